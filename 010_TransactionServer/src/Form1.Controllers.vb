' Handles the form's work with the door controllers. It loads controller records from SQL Server
' into objDTController and into the transaction server, and pings controllers and fingerprint
' units to fill the status lists. It also builds binary UDP packets that set a controller's clock
' or delete a visitor card. A timer goes through today's visitor transaction rows and deletes each
' card from reachable controllers. It then either checks the visitor out in the FVMS database or
' archives and removes the local visitor record. Both packets put their length in byte 1 and a
' two-byte checksum in bytes 2 and 3, which GetByteCheckSum fills last.
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Data
Imports System.Data.SqlClient
Imports System.Threading
Imports SQLDMO
Imports Microsoft.Win32

Imports System.Data.OleDb
Imports System.Text
Imports System.Net.Sockets
Imports System.Net


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Declaration"

    ''' <summary>
    ''' Receives the error text that TransServerObj.AddController reports during Reset; it is not
    ''' read back here.
    ''' </summary>
    Dim msgErr As String
    ''' <summary>
    ''' In-memory list of known controllers, with Controller (tag name), IP and Mac columns; Reset
    ''' fills it and SendDateTime iterates it.
    ''' </summary>
    Dim objDTController As DataTable
    Dim objDR As DataRow
    ''' <summary>
    ''' True only while SendDateTime is running; the visitor-card timer writes it to the log when it
    ''' fails, to show whether a clock sync was in progress.
    ''' </summary>
    Dim GlobalSendDateTime As Boolean

    ''' <summary>
    ''' Socket used for clock-sync packets; it is connected to each controller in turn before
    ''' sending.
    ''' </summary>
    Dim udpClient As UdpClient
    ''' <summary>
    ''' Separate socket for visitor-card delete packets, so the timer's deletions do not re-target
    ''' the clock-sync socket.
    ''' </summary>
    Dim udpClientVD As UdpClient

    ''' <summary>
    ''' Acknowledgement flag that the delete-card path waits on: it is cleared before a send and
    ''' counts as success when it reads 1 after the wait.
    ''' </summary>
    Dim ReceivedStatus As Integer
    ''' <summary>
    ''' When set, the ping and delete loops below stop at their next iteration instead of finishing
    ''' every row.
    ''' </summary>
    Dim boolForceRestart As Boolean
    Const MAX_BYTE_VALUE As Integer = 255
    Const PORT_NUM As Integer = 2003           ' the controllers' UDP command port
    ''' <summary>
    ''' Open connection to the CCTV event receiver, or Nothing when it is stopped; StartCCTVNuuo and
    ''' StopCCTVNuuo own its lifetime.
    ''' </summary>
    Dim CCTVClient As TcpClient

#End Region

    Friend WithEvents btnReset As System.Windows.Forms.ToolStripButton
    Friend WithEvents ListViewDoor As System.Windows.Forms.ListView
    Friend WithEvents TimerDeleteGroupCard As System.Windows.Forms.Timer
    Friend WithEvents ListViewFP As System.Windows.Forms.ListView

    Private Sub btnReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReset.Click
        ' Rebuilds the live view: clears the transaction list, shows its tab and blocks repeat
        ' clicks until loading ends.
        ListView1.Items.Clear()
        Me.Cursor = Cursors.WaitCursor

        TabControl1.SelectedIndex = 0

        btnReset.Enabled = False
        Dim cnn As New SqlConnection(My.MySettings.Default.ConnStr)
        Try
            cnn.Open()
            Dim cm As New SqlCommand("Select * from Controller", cnn)
            Dim dr As SqlDataReader = cm.ExecuteReader
            While (dr.Read())
                ' Rows.Contains searches objDTController's primary key, so the table must have a
                ' key on the tag-name column or this call throws; controllers that are already
                ' loaded are skipped, so a second Reset adds only new rows.
                If objDTController.Rows.Contains(dr("TagName").ToString()) Then

                Else
                    ' The controller is registered with the transaction server by its MAC
                    ' (Controller_09) before it is added to the local list; any failure text goes
                    ' into msgErr.
                    TransServerObj.AddController(dr("Controller_09").ToString, msgErr)

                    objDR = objDTController.NewRow()
                    objDR("Controller") = dr("TagName").ToString
                    objDR("IP") = dr("Controller_01").ToString
                    objDR("Mac") = dr("Controller_09").ToString
                    objDTController.Rows.Add(objDR)

                End If
            End While
            dr.Close()
        Catch ex As Exception
            MsgBox("Reset : " & ex.Message.ToString)
        Finally
            ' Runs even after an error, so the connection is released and the button and cursor
            ' are restored below.
            cnn.Close()
        End Try
        Me.Cursor = Cursors.Default
        btnReset.Enabled = True
    End Sub

    Private Sub AboutUsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutUsToolStripMenuItem.Click
        Dim objAboutUs As New FrmAboutUs
        objAboutUs.Show()
    End Sub

    Private Sub TimerCheckDoorStatus_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerCheckDoorStatus.Tick

    End Sub
    ''' <summary>
    ''' Rebuilds the door list by pinging every controller in tag-name order; reachable ones get
    ''' image 0 and Online, the others image 1 and Offline.
    ''' </summary>
    Public Sub RefreshDoorStatus()
        ListViewDoor.Items.Clear()

        Try

            ' Pings block the UI thread, so DoEvents here and in the loop keeps the form
            ' repainting and lets a restart request set boolForceRestart mid-scan.
            Application.DoEvents()
            Dim TagName As String = ""
            Dim GroupNo As Integer = 0
            Dim ControllerIP As String = ""
            Dim ControllerMAC As String = ""
            Dim ControllerDoorID As String = ""
            Dim cnn As New SqlConnection(My.MySettings.Default.ConnStr.ToString)
            cnn.Open()
            Dim adp As New SqlDataAdapter("select * from Controller Order By TagName", cnn)
            Dim ds As New DataSet
            adp.Fill(ds, "Controller")
            If ds.Tables("Controller").Rows.Count > 0 Then
                For i = 0 To ds.Tables("Controller").Rows.Count - 1
                    If boolForceRestart = True Then Exit For
                    ControllerIP = ds.Tables("Controller").Rows(i).Item("Controller_01").ToString
                    ControllerMAC = ds.Tables("Controller").Rows(i).Item("Controller_09").ToString
                    ControllerDoorID = ds.Tables("Controller").Rows(i).Item("Controller_02").ToString
                    Application.DoEvents()

                    ' Ping waits up to PingCommandTimeOut milliseconds per controller, so a full
                    ' scan of offline units can take about that value times the row count.
                    If My.Computer.Network.Ping(ControllerIP, Val(My.MySettings.Default.PingCommandTimeOut)) = True Then

                        ' Column order is blank, tag name, IP, door ID (Controller_02), MAC,
                        ' status; it must match the column headers of ListViewDoor.
                        Dim lvitems As New ListViewItem(New String() {"", ds.Tables("Controller").Rows(i).Item("TagName").ToString, ControllerIP, ControllerDoorID, ControllerMAC, "Online"}, -1, Color.Empty, Color.White, Nothing)
                        lvitems.ImageIndex = 0
                        ListViewDoor.Items.AddRange(New System.Windows.Forms.ListViewItem() {lvitems})
                    Else

                        Dim lvitems As New ListViewItem(New String() {"", ds.Tables("Controller").Rows(i).Item("TagName").ToString, ControllerIP, ControllerDoorID, ControllerMAC, "Offline"}, -1, Color.Empty, Color.White, Nothing)
                        lvitems.ImageIndex = 1
                        ListViewDoor.Items.AddRange(New System.Windows.Forms.ListViewItem() {lvitems})
                    End If
                Next
            End If
            cnn.Close()
        Catch ex As Exception
            SystemLog("Refresh Door Status : " & ex.Message.ToString())
        End Try

    End Sub


    ''' <summary>
    ''' Fills the door list from the same query as RefreshDoorStatus without pinging, so every
    ''' controller appears as Offline with image 1 until a real status refresh runs.
    ''' </summary>
    Public Sub ShowAllDoor()
        ListViewDoor.Items.Clear()
        Try

            Application.DoEvents()
            Dim TagName As String = ""
            Dim GroupNo As Integer = 0
            Dim ControllerIP As String = ""
            Dim ControllerMAC As String = ""
            Dim ControllerDoorID As String = ""
            Dim cnn As New SqlConnection(My.MySettings.Default.ConnStr.ToString)
            cnn.Open()
            Dim adp As New SqlDataAdapter("select * from Controller Order By TagName", cnn)
            Dim ds As New DataSet
            adp.Fill(ds, "Controller")
            If ds.Tables("Controller").Rows.Count > 0 Then
                For i = 0 To ds.Tables("Controller").Rows.Count - 1
                    ControllerIP = ds.Tables("Controller").Rows(i).Item("Controller_01").ToString
                    ControllerMAC = ds.Tables("Controller").Rows(i).Item("Controller_09").ToString
                    ControllerDoorID = ds.Tables("Controller").Rows(i).Item("Controller_02").ToString
                    Application.DoEvents()

                    Dim lvitems As New ListViewItem(New String() {"", ds.Tables("Controller").Rows(i).Item("TagName").ToString, ControllerIP, ControllerDoorID, ControllerMAC, "Offline"}, -1, Color.Empty, Color.White, Nothing)
                    lvitems.ImageIndex = 1
                    ListViewDoor.Items.AddRange(New System.Windows.Forms.ListViewItem() {lvitems})

                Next
            End If
            cnn.Close()
        Catch ex As Exception
            SystemLog("Refresh Door Status : " & ex.Message.ToString())
        End Try

    End Sub
    ''' <summary>
    ''' Same ping scan as RefreshDoorStatus, but over the fingerprint units in Table43, using
    ''' Table43_02 as the address and Table43_01 as the shown name.
    ''' </summary>
    Public Sub RefreshFPStatus()
        ListViewFP.Items.Clear()

        Try

            Application.DoEvents()
            Dim TagName As String = ""
            Dim GroupNo As Integer = 0
            Dim ControllerIP As String = ""
            Dim ControllerMAC As String = ""
            Dim ControllerDesc As String = ""
            Dim cnn As New SqlConnection(My.MySettings.Default.ConnStr.ToString)
            cnn.Open()


            Dim adp As New SqlDataAdapter("select *,CASE WHEN Table43_05 = '1' THEN 1 ELSE 0 END AS Status from Table43 ", cnn)
            Dim ds As New DataSet
            adp.Fill(ds, "Controller")
            If ds.Tables("Controller").Rows.Count > 0 Then
                For i = 0 To ds.Tables("Controller").Rows.Count - 1
                    If boolForceRestart = True Then Exit For
                    ControllerIP = ds.Tables("Controller").Rows(i).Item("Table43_02").ToString
                    Application.DoEvents()

                    If My.Computer.Network.Ping(ControllerIP, Val(My.MySettings.Default.PingCommandTimeOut)) = True Then


                        ' Fingerprint rows have only four columns (blank, name, IP, status),
                        ' unlike the six used for doors.
                        Dim lvitems As New ListViewItem(New String() {"", ds.Tables("Controller").Rows(i).Item("Table43_01").ToString, ControllerIP, "Online"}, -1, Color.Empty, Color.White, Nothing)
                        lvitems.ImageIndex = 0
                        ListViewFP.Items.AddRange(New System.Windows.Forms.ListViewItem() {lvitems})
                    Else


                        Dim lvitems As New ListViewItem(New String() {"", ds.Tables("Controller").Rows(i).Item("Table43_01").ToString, ControllerIP, "Offline"}, -1, Color.Empty, Color.White, Nothing)
                        lvitems.ImageIndex = 1
                        ListViewFP.Items.AddRange(New System.Windows.Forms.ListViewItem() {lvitems})
                    End If
                Next

            End If
            cnn.Close()
        Catch ex As Exception
            SystemLog("Refresh FP Status : " & ex.Message.ToString())
        End Try

    End Sub

    Private Sub btnDoorStatus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDoorStatus.Click
        ' Tab 1 is shown before the scan, so the user watches the door list fill as each ping
        ' finishes.
        TabControl1.SelectedIndex = 1
        Me.Cursor = Cursors.WaitCursor
        RefreshDoorStatus()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub btnLiveTrans_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLiveTrans.Click
        TabControl1.SelectedIndex = 0
    End Sub

    Private Sub InsertVisitorDBToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InsertVisitorDBToolStripMenuItem.Click
        Dim objInsertVisitor As New frmInsertVisitor
        objInsertVisitor.ShowDialog()
    End Sub

    Private Sub ControllerDateToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ControllerDateToolStripMenuItem.Click
        SendDateTime()
    End Sub

    Private Sub CardAuditToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CardAuditToolStripMenuItem.Click
        Dim objCardAudit As New DBCardAudit
        objCardAudit.ShowDialog()
    End Sub

    Private Sub BackupToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BackupToolStripMenuItem.Click
        Dim objBackup As New FrmBackup
        objBackup.ShowDialog()
    End Sub

    ''' <summary>
    ''' Visitor-card sweep. The timer is switched off for the whole run and back on at the end, so a
    ''' tick cannot re-enter while DoEvents and slow pings are running inside this handler.
    ''' </summary>
    Private Sub TimerDeleteGroupCard_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerDeleteGroupCard.Tick
        TimerDeleteGroupCard.Enabled = False
        Dim cnn As New SqlConnection(My.MySettings.Default.ConnStr.ToString)
        Try
            cnn.Open()
            Dim ds As New DataSet
            Dim adp As New SqlDataAdapter("select * from tblTransaction4 where TrDate=@TrDate", cnn)
            ' TrDate is compared as text in yyyy/MM/dd form, so only rows stored in that exact
            ' format for today are picked up.
            adp.SelectCommand.Parameters.AddWithValue("@TrDate", Format(Today.Date, "yyyy/MM/dd"))
            adp.Fill(ds, "CardToDelete")

            ' Only controllers linked through Table42 by tag name get the delete command; others
            ' never see visitor deletions.
            Dim adp1 As New SqlDataAdapter("SELECT Controller.TagName, Controller.Controller_01, Controller.Controller_02, Controller.Controller_09 FROM Controller INNER JOIN Table42 ON Controller.TagName = Table42.Table42_01", cnn)
            Dim CardNo As String
            Dim CardNo32 As Integer
            adp1.Fill(ds, "Controller")

            For i = 0 To ds.Tables("CardToDelete").Rows.Count - 1
                If boolForceRestart = True Then Exit For

                CardNo = ds.Tables("CardToDelete").Rows(i).Item("CardNo").ToString

                ' Becomes True once at least one reachable controller took the delete, or when
                ' auto-delete is off and a controller is merely reachable; if every controller is
                ' offline, the row is left for a later tick.
                Dim CheckDeletedVCard As Boolean = False
                For j = 0 To ds.Tables("Controller").Rows.Count - 1
                    If boolForceRestart = True Then Exit For
                    Dim DefaultMsg As String = ""
                    Dim CardNo11 As Integer = 0
                    Dim ControllerIP As String = ""
                    Dim ControllerMAC As String = ""
                    Dim ControllerDoorID As String = ""
                    ControllerIP = ds.Tables("Controller").Rows(j).Item("Controller_01").ToString
                    ControllerMAC = ds.Tables("Controller").Rows(j).Item("Controller_09").ToString
                    ControllerDoorID = ds.Tables("Controller").Rows(j).Item("Controller_02").ToString
                    Application.DoEvents()

                    ' A short fixed 300 ms ping skips offline controllers, so a delete is never
                    ' sent to a unit that does not answer.
                    If My.Computer.Network.Ping(ControllerIP, 300) = False Then
                    Else
                        ' Card numbers above Int32.MaxValue are narrowed to their low 32 bits. For
                        ' example 3000000000 becomes -1294967296, and the packet still carries the
                        ' same four bytes, which read as 3000000000 when taken as unsigned.
                        If Val(CardNo) > 2147483647 Then
                            Dim CardNo64 As Int64 = Val(CardNo)
                            CardNo32 = BitConverter.ToInt32(BitConverter.GetBytes(CardNo64), 0)
                        Else
                            CardNo32 = Val(CardNo)
                        End If

                        If My.MySettings.Default.AutoDeleteVisitorCard = True Then

                            ' JSendDeleteVisitorCard returns True whenever the send raised no
                            ' exception; a missing acknowledgement only sets DefaultMsg.
                            If JSendDeleteVisitorCard(ControllerIP, ControllerDoorID, CardNo32, DefaultMsg) = False Then
                            Else
                                CheckDeletedVCard = True
                            End If
                        Else

                            ' With auto-delete off, a reachable controller is enough to treat the
                            ' card as handled, so the record cleanup below still runs.
                            CheckDeletedVCard = True
                        End If

                    End If
                Next

                If CheckDeletedVCard = True Then
                    If My.MySettings.Default.FVMSEnable = True Then

                        Dim cnnFVMS As New SqlConnection(My.MySettings.Default.FVMSConnStr.ToString)
                        cnnFVMS.Open()
                        Dim boolCheckOutDateTime As Boolean = False
                        ' TrTime is read by position as HH?mm?ss, for example 17:30:05 gives 17,
                        ' 30 and 5; a shorter string throws and ends the whole sweep through the
                        ' outer Catch.
                        Dim CheckOutDateTime As Date = New Date(Today.Year, Today.Month, Today.Day, Val(ds.Tables("CardToDelete").Rows(i).Item("TrTime").ToString.Substring(0, 2)), Val(ds.Tables("CardToDelete").Rows(i).Item("TrTime").ToString.Substring(3, 2)), Val(ds.Tables("CardToDelete").Rows(i).Item("TrTime").ToString.Substring(6, 2)))

                        Dim cmdCheckIn As New SqlCommand("Select CheckInDateTime from vis_VisitorCheckInRecord WHERE CheckOutDateTime is Null And CardNo=@CardNo", cnnFVMS)
                        cmdCheckIn.Parameters.AddWithValue("@CardNo", CStr(Val(CardNo)))
                        Dim drCheckIn As SqlDataReader = cmdCheckIn.ExecuteReader()
                        Dim CheckInDateTime As Date
                        ' If no open check-in exists, CheckInDateTime keeps Date's default minimum
                        ' value, so the comparison below goes to the UPDATE, which then matches no
                        ' row.
                        If drCheckIn.Read() Then
                            CheckInDateTime = drCheckIn("CheckInDateTime")
                        End If
                        drCheckIn.Close()

                        ' A swipe earlier than the open check-in belongs to an older visit, so the
                        ' transaction row is removed without closing the check-in.
                        If CheckOutDateTime < CheckInDateTime Then
                            boolCheckOutDateTime = True
                        Else
                            Dim sqlUpdate As String
                            sqlUpdate = "UPDATE vis_VisitorCheckInRecord SET CheckOutDateTime = @CheckOutDateTime WHERE CheckOutDateTime is Null And CardNo=@CardNo"
                            Dim cm2 As New SqlCommand(sqlUpdate, cnnFVMS)
                            ' The check-out is stamped with the current time, not with the swipe
                            ' time worked out above.
                            cm2.Parameters.Add("@CheckOutDateTime", SqlDbType.DateTime).Value = Now()
                            cm2.Parameters.AddWithValue("@CardNo", CStr(Val(CardNo)))

                            Dim intresult As Integer = cm2.ExecuteNonQuery()
                            ' The transaction row is deleted only when a check-in record was
                            ' actually closed; otherwise it stays and is tried again on a later
                            ' tick.
                            If intresult > 0 Then
                                boolCheckOutDateTime = True
                            Else
                                boolCheckOutDateTime = False
                            End If


                        End If

                        If boolCheckOutDateTime = True Then
                            Dim sqlStr As String = "Delete From tblTransaction4 Where ID=@ID"
                            Dim cm6 As New SqlCommand(sqlStr, cnn)
                            cm6.Parameters.AddWithValue("@ID", ds.Tables("CardToDelete").Rows(i).Item("ID"))
                            cm6.ExecuteNonQuery()
                        End If
                        cnnFVMS.Close()
                    Else
                        Dim sqlStr As String = ""
                        Try

                            ' Without FVMS, the local VisitorDetails row decides the cleanup: when
                            ' it exists, it is copied to VisitorDetailsTmp, then deleted, then the
                            ' transaction row is deleted.
                            Dim cmCheck1 As New SqlCommand("Select * from VisitorDetails Where CardNo=@CardNo", cnn)
                            cmCheck1.Parameters.AddWithValue("@CardNo", CardNo)
                            Dim drCheck1 As SqlDataReader = cmCheck1.ExecuteReader()
                            If drCheck1.Read() Then

                                sqlStr = "INSERT INTO Table12 ([Table12_01], [Table12_02], [Table12_03], [Table12_04], [Table12_05], [Table12_06], [Table12_07], [Table12_08], [Table12_09], [Table12_10], [Table12_11], [Table12_12], [Table12_13], [Table12_14], [Table12_15], [Table12_16], [Table12_50]) VALUES ('" & CardNo & "','" & drCheck1("AccessLevel").ToString.Replace("'", "") & "',N'" & drCheck1("Name").ToString.Replace("'", "") & "','" & drCheck1("ExpiryDate").ToString & "','" & drCheck1("VisitorDetails_06").ToString.Replace("'", "") & "',N'" & drCheck1("Company").ToString.Replace("'", "") & "','" & drCheck1("ContactNo").ToString.Replace("'", "") & "','" & drCheck1("IDNo").ToString.Replace("'", "") & "',N'" & drCheck1("Title").ToString.Replace("'", "") & "','" & drCheck1("HostCardNo").ToString.Replace("'", "") & "','" & drCheck1("VisitorDetails_03").ToString.Replace("'", "") & "','" & drCheck1("VisitorDetails_02").ToString.Replace("'", "") & "','" & drCheck1("VisitorDetails_04").ToString.Replace("'", "") & "','" & drCheck1("VisitorDetails_05").ToString.Replace("'", "") & "','" & drCheck1("PinCardNo").ToString.Replace("'", "") & "',N'" & drCheck1("HostName").ToString.Replace("'", "") & "','" & drCheck1("VisitorDetails_06").ToString.Replace("'", "") & "')"

                            End If
                            drCheck1.Close()

                            ' sqlStr is non-empty only when the VisitorDetails lookup found a row.
                            If sqlStr <> "" Then
                                ' The copy must run before the delete below, or the visitor's
                                ' details would be lost with no archived row.
                                Dim cmStr As New SqlCommand("INSERT INTO VisitorDetailsTmp SELECT * FROM VisitorDetails where cardno = @CardNo", cnn)
                                cmStr.Parameters.AddWithValue("@CardNo", CardNo)
                                cmStr.ExecuteNonQuery()

                                Dim cm2 As New SqlCommand("Delete From VisitorDetails Where CardNo=@CardNo", cnn)
                                cm2.Parameters.AddWithValue("@CardNo", CardNo)
                                cm2.ExecuteNonQuery()
                                Dim cm3 As New SqlCommand("Delete From tblTransaction4 Where ID=@ID", cnn)
                                cm3.Parameters.AddWithValue("@ID", ds.Tables("CardToDelete").Rows(i).Item("ID"))
                                cm3.ExecuteNonQuery()
                            End If

                        Catch ex As Exception
                            SystemLog("DeleteVCard DR: " & ex.Message.ToString())
                            SystemLog("WebStatus : " + CheckWebStatus.ToString())
                            SystemLog("DateTime Status : " + GlobalSendDateTime.ToString())
                        End Try
                    End If
                End If
            Next

            cnn.Close()
        Catch ex As Exception
            SystemLog("DeleteVCard : " & ex.Message.ToString())
            SystemLog("WebStatus : " + CheckWebStatus.ToString())
            SystemLog("DateTime Status : " + GlobalSendDateTime.ToString())

        Finally
            cnn.Close()
        End Try
        ' Set after every run, whether or not it succeeded, before the timer is turned back on.
        GlobalBoolEvent = True
        TimerDeleteGroupCard.Enabled = True


    End Sub

    Private Sub ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem1.Click
        Dim objdatabase As New FrmDB
        objdatabase.ShowDialog()
    End Sub


    Private Sub PreferencesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PreferencesToolStripMenuItem.Click
        Dim objPreferences As New Preferences
        objPreferences.SetParent(Me)
        objPreferences.ShowDialog()

        Try
            ' The setting is in minutes, so 5 gives 300000 ms. A zero or non-numeric value makes
            ' the Interval setter throw, which the empty Catch absorbs, leaving the previous
            ' interval in place.
            TimerDateTime.Interval = CInt(Val(My.MySettings.Default.ChkSendDateTime) * 60000)

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returns True when any active UDP listener on this machine is bound to port 2007 or 2008; any
    ''' error while querying reports False.
    ''' </summary>
    Public Function checkSDKPort() As Boolean
        Dim bolsdkport As Boolean
        Try
            bolsdkport = False
            Dim ipProps As System.Net.NetworkInformation.IPGlobalProperties = _
            System.Net.NetworkInformation.IPGlobalProperties.GetIPGlobalProperties()
            Dim udpEndPoints() As IPEndPoint = ipProps.GetActiveUdpListeners()
            For u As Integer = 0 To udpEndPoints.GetLength(0) - 1
                If udpEndPoints(u).Port.ToString() = "2007" Or udpEndPoints(u).Port.ToString() = "2008" Then
                    bolsdkport = True
                End If
            Next
            Return bolsdkport
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Sends the server's date and time to every controller loaded by Reset and lists each result in
    ''' ListView1.
    ''' </summary>
    Public Sub SendDateTime()
        ' The flag is raised for the whole loop and cleared after it. Each controller costs at
        ' least the 500 ms wait inside JSendDateTime, so the form blocks for about half a second
        ' per controller.
        GlobalSendDateTime = True
        For Each dr As DataRow In objDTController.Rows
            Dim aErr As String = ""
            If JSendDateTime(dr("IP").ToString, 0, aErr) Then
                Showlist("Sync Date Time : " & dr("Controller").ToString & " (" & dr("IP").ToString & ")")
            Else
                Showlist("Sync Date Time Fail : " & dr("Controller").ToString & " (" & dr("IP").ToString & ") " & aErr)
            End If
        Next
        GlobalSendDateTime = False
    End Sub

    ''' <summary>
    ''' Connects to the CCTV alarm receiver at CCTVIP:CCTVPortNo. Returns False when it can't be reached.
    ''' </summary>
    Public Function StartCCTVNuuo() As Boolean
        ' Any existing connection is closed first, so repeated starts never leave an old socket
        ' open.
        StopCCTVNuuo()
        Try
            CCTVClient = New TcpClient(My.Settings.CCTVIP, CInt(Val(My.Settings.CCTVPortNo)))
            Return True
        Catch ex As Exception
            SystemLog("Start CCTV : " & ex.Message.ToString)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Safe to call when nothing is connected; afterwards CCTVClient is Nothing, so StartCCTVNuuo
    ''' must run again before SendData.
    ''' </summary>
    Public Sub StopCCTVNuuo()
        If CCTVClient IsNot Nothing Then CCTVClient.Close()
        CCTVClient = Nothing
    End Sub

    ''' <summary>
    ''' Sends one event line to the CCTV receiver. Throws when the CCTV service is not started.
    ''' </summary>
    Public Sub SendData(ByVal Data As String)
        ' Each message is sent as UTF-8 with a CR LF ending, so the receiver can split events by
        ' line.
        Dim aBytes As Byte() = Encoding.UTF8.GetBytes(Data & vbCrLf)
        CCTVClient.GetStream().Write(aBytes, 0, aBytes.Length)
    End Sub

    ''' <summary>
    ''' Builds a 16-byte set-clock packet, sends it to the controller's UDP command port and waits
    ''' 500 ms. The return value reports only whether an exception occurred; err carries the message
    ''' text.
    ''' </summary>
    Public Function JSendDateTime(ByVal IP As String, ByVal DoorID As Integer, ByRef err As String) As Boolean
        Dim ReceivedStatus As Integer
        Dim bolReturn As Boolean = False

        ' VB arrays are declared by upper bound, so aData(15) holds 16 bytes, matching the length
        ' written in byte 1.
        Dim aData(15) As Byte
        ' strstep records how far the method got, so the log written in the Catch shows whether
        ' the error was in building, connecting or sending.
        Dim strstep As String = "1"

        Try
            aData(0) = 0
            aData(1) = 16
            aData(2) = 0
            aData(3) = 0
            aData(4) = 1
            aData(5) = 0
            aData(6) = 48
            aData(7) = 1
            aData(8) = 0
            strstep = "2"

            Dim yBytes(1) As Byte
            ' BitConverter gives the year's bytes low byte first on a little-endian machine, so
            ' element 1 is the high byte; writing it first stores the year big-endian, for example
            ' 0x07D0 becomes 0x07 then 0xD0.
            yBytes = BitConverter.GetBytes(Now.Year)
            aData(9) = yBytes(1)
            aData(10) = yBytes(0)

            aData(11) = Now.Month
            aData(12) = Now.Day
            aData(13) = Now.Hour
            aData(14) = Now.Minute
            aData(15) = Now.Second

            ' Must run after every payload byte is set, because it sums bytes 4 to 15 into bytes 2
            ' and 3.
            GetByteCheckSum(aData)

            strstep = "3"

            ' Connect only sets the default remote endpoint for this socket, so the Send below
            ' that has no address goes to this controller.
            udpClient.Connect(IPAddress.Parse(IP), PORT_NUM)

            Dim bytes As Integer = udpClient.Send(aData, aData.Length)

            strstep = "4"
            ' Replies are not read here; the thread just sleeps for a fixed wait before checking
            ' the status flag.
            Threading.Thread.Sleep(500)

            If ReceivedStatus = 1 Then
                ReceivedStatus = 0
                bolReturn = True
            Else
                bolReturn = False
                err = "Time Out"
            End If

            JSendDateTime = True
        Catch ex As Exception
            SystemLog("Sync Date Time To Controller: " & strstep & " (" & IP & ")")
            SystemLog(ex.Message.ToString())
            err = ex.Message.ToString

            JSendDateTime = False
        End Try

    End Function
    ''' <summary>
    ''' Builds a 13-byte delete-card packet with the card number in bytes 9 to 12, sends it on the
    ''' visitor socket and waits 500 ms for ReceivedStatus to become 1. It returns False only when
    ''' an exception is raised.
    ''' </summary>
    Public Function JSendDeleteVisitorCard(ByVal IP As String, ByVal DoorID As Integer, ByVal acardno As Integer, ByRef err As String) As Boolean
        Dim bolReturn As Boolean = False

        Dim aData(12) As Byte

        Try
            aData(0) = 0
            ' Byte 1 carries the packet length, here 13.
            aData(1) = aData.Length
            aData(2) = 0
            aData(3) = 0
            aData(4) = 1
            aData(5) = 0
            aData(6) = 52
            aData(7) = 19
            aData(8) = 1

            '********* Card No ***********
            Dim xBytes(3) As Byte
            ' The card's four bytes are reversed into big-endian order; for example 0x01020304 is
            ' sent as 1, 2, 3, 4.
            xBytes = BitConverter.GetBytes(acardno)
            aData(9) = xBytes(3)
            aData(10) = xBytes(2)
            aData(11) = xBytes(1)
            aData(12) = xBytes(0)
            '*********

            GetByteCheckSum(aData)

            udpClientVD.Connect(IPAddress.Parse(IP), PORT_NUM)
            ' The flag is cleared right before sending, so an acknowledgement left over from an
            ' earlier command is not counted for this card.
            ReceivedStatus = 0
            Dim bytes As Integer = udpClientVD.Send(aData, aData.Length)
            Threading.Thread.Sleep(500)

            If ReceivedStatus = 1 Then
                ReceivedStatus = 0
                bolReturn = True
            Else
                bolReturn = False
                err = "Time Out"
            End If
            JSendDeleteVisitorCard = True
        Catch ex As Exception
            err = ex.Message.ToString
            JSendDeleteVisitorCard = False
        End Try

    End Function

    ''' <summary>
    ''' Fills the two checksum bytes of a packet: it adds every byte from index 4 to the end, then
    ''' writes the high part into aData(2) and the low part into aData(3). Bytes 0 to 3 are left out
    ''' of the sum, so the checksum bytes do not count themselves.
    ''' </summary>
    Public Function GetByteCheckSum(ByRef aData As Byte()) As Boolean
        Dim Sum As Integer = 0
        Dim ByteOverFlow As Integer = 0
        Dim i As Integer = 4

        Do While i < aData.Length
            Sum += aData(i)
            i += 1
        Loop

        ' MAX_BYTE_VALUE is 255 here, so this is the largest value one byte can hold. Each 256
        ' taken off the sum adds one to the high byte.
        If Sum > MAX_BYTE_VALUE Then
            ByteOverFlow = 0
            ' Repeated subtraction acts as divide and remainder by 256; for a sum of 300, one pass
            ' leaves 44, so byte 2 becomes 1 and byte 3 becomes 44.
            Do While Sum > MAX_BYTE_VALUE
                ByteOverFlow += 1
                Sum -= 256
            Loop
            aData(2) = ByteOverFlow
            aData(3) = Sum
        Else
            aData(2) = 0
            aData(3) = Sum
        End If

    End Function

    Private Sub ImportToolToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImportToolToolStripMenuItem.Click
        Dim objImportExcel As New ImportExcel
        objImportExcel.ShowDialog()
    End Sub

    Private Sub TimerCheckRestart_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerCheckRestart.Tick
        Try
            Dim I As Integer = 1
            Dim dt As DateTime
            For I = 1 To 23
                dt = DateTime.Now
                ' At minute 25 or 45 of hours 1 to 23, the transaction server is switched off and
                ' on again. It fires again on every tick that falls inside that minute.
                If dt.Hour = I And dt.Minute = 25 And dt.Second <= 59 Then
                    ListView1.Items.Clear()

                    SystemLog("Reactive TS Server")
                    TransServerObj.Active = False
                    TransServerObj.Active = True
                ElseIf dt.Hour = I And dt.Minute = 45 And dt.Second <= 59 Then
                    ListView1.Items.Clear()

                    SystemLog("Reactive TS Server")
                    TransServerObj.Active = False
                    TransServerObj.Active = True
                End If
            Next
        Catch ex As Exception
            SystemLog("TmrRestart : " & ex.Message.ToString)
        End Try

    End Sub

    Private Sub ToolStripButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton2.Click
        ' Tab 2 holds the fingerprint list, which is filled by a full ping scan while the wait
        ' cursor shows.
        TabControl1.SelectedIndex = 2
        Me.Cursor = Cursors.WaitCursor
        RefreshFPStatus()
        Me.Cursor = Cursors.Default
    End Sub



End Class
