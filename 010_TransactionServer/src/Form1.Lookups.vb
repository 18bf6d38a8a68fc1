' Answers lookups for the transaction server against the SQL Server database named by the ConnStr
' setting. It looks up controller fields, transaction names, card holder names and types,
' temporary card mapping, photos, alarm input names and the highest transaction ID. Each lookup
' opens its own connection, reads at most the first row, and closes the connection in Finally, so
' calls share no connection state; most of them turn an error into a neutral value such as "",
' False, Nothing or 0. Menu and toolbar handlers switch the server object's Active flag, test the
' database, count or delete transaction rows, rewrite negative card numbers, and insert fixed test
' events through SaveTrans. TimerCheckDB_Tick uses SQLFailConnectCounter to decide when to try
' reconnecting, and it brings the server online again when a connection opens.
Imports System
Imports System.Data
Imports System.Data.SqlClient


Imports System.Threading
Imports Microsoft.Win32

Imports FalcoNetworkLib

Imports System.Text


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Read by TimerCheckDB_Tick, which only tries to reconnect once this is 5 or more, and set
    ''' back to 0 there after a connection opens.
    ''' </summary>
    Private SQLFailConnectCounter As Integer       ' counter  for ms-sql connection error



    ''' <summary>
    ''' The handlers in this class start and stop this server only through its Active flag, and
    ''' setting it False then True restarts it.
    ''' </summary>
    Public TransServerObj As FalcoNetworkLib.FalcoTransactionsServer

    Friend WithEvents lblStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents btnEnable As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnDisable As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TimerCheckDB As System.Windows.Forms.Timer
    Friend WithEvents lblSystemdate As System.Windows.Forms.ToolStripLabel

    ''' <summary>
    ''' Returns the door ID (Controller_02) of the controller row at this IP for the event's door, the
    ''' first field of the attendance log line. Returns "" when no row matches or the query fails.
    ''' </summary>
    Public Function GetUnitNoByIP(ByVal IP As String, ByVal DoorID As String) As String
        Return GetControllerField("Controller_02", IP, DoorID)
    End Function

    ''' <summary>
    ''' Returns the TagName of the controller row at this IP for the event's door, or "".
    ''' </summary>
    Public Function GetTagNameByIP(ByVal IP As String, ByVal DoorID As String) As String
        Return GetControllerField("TagName", IP, DoorID)
    End Function

    ''' <summary>
    ''' Shared body of the two controller lookups: it selects one column from the Controller row
    ''' matching both the IP (Controller_01) and the door (Controller_02). Field is spliced into the
    ''' SQL text as a column name rather than passed as a parameter, so callers pass fixed column
    ''' names, as the two wrappers above do.
    ''' </summary>
    Private Function GetControllerField(ByVal Field As String, ByVal IP As String, ByVal DoorID As String) As String
        Dim conn As New SqlConnection(My.Settings.ConnStr.ToString)
        Try
            conn.Open()
            Dim cmd As New SqlCommand("Select " & Field & " from Controller WHere Controller_01 = @IP AND Controller_02 = @DoorID", conn)
            cmd.Parameters.AddWithValue("@IP", If(IP, ""))
            cmd.Parameters.AddWithValue("@DoorID", DoorID)
            Dim dr As SqlDataReader = cmd.ExecuteReader
            ' Default so that a query returning no row yields "" rather than Nothing; with several
            ' matching rows only the first is read.
            GetControllerField = ""
            If dr.Read() Then GetControllerField = dr(Field).ToString
            dr.Close()
        Catch ex As Exception
            ' Open or query failures reach the caller as "", the same value as no match, so the
            ' two cannot be told apart.
            Return ""
        Finally
            conn.Close()
            conn.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' True when the controller belongs to the visitor-card group (Table42), whose controllers
    ''' TimerDeleteGroupCard removes visitor cards from. No row or an error gives False.
    ''' </summary>
    Public Function CheckGroupDeleteController(ByVal TagName As String) As Boolean
        Dim conn As New SqlConnection(My.Settings.ConnStr.ToString)
        Try
            conn.Open()
            Dim cmd As New SqlCommand("Select Table42_01 from Table42 WHere Table42_01 = @TagName", conn)
            cmd.Parameters.AddWithValue("@TagName", If(TagName, ""))
            Dim dr As SqlDataReader = cmd.ExecuteReader
            ' Whether Read() finds any matching row is the whole test; the column value itself is
            ' not used.
            CheckGroupDeleteController = dr.Read()
            dr.Close()
        Catch ex As Exception
            Return False
        Finally
            conn.Close()
            conn.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Maps a transaction code to its TRANSACTIONS text in TrCode; a code with no TrCode row and a
    ''' failed query both give "".
    ''' </summary>
    Public Function GetTrTransaction(ByVal Code As String) As String
        Dim TransactionName As String = ""
        Dim conn As New SqlConnection(My.Settings.ConnStr.ToString)

        Try
            conn.Open()
            Dim cmdTrCode As New SqlCommand("Select TRANSACTIONS from TrCode WHere Code = @Code", conn)
            cmdTrCode.Parameters.AddWithValue("@Code", If(Code, ""))
            Dim drTrCode As SqlDataReader = cmdTrCode.ExecuteReader
            If drTrCode.Read() Then
                TransactionName = drTrCode("TRANSACTIONS").ToString
            Else
                TransactionName = ""
            End If
            drTrCode.Close()

            Return TransactionName

        Catch ex As Exception
            Return ""
        Finally
            conn.Close()
            conn.Dispose()
        End Try

    End Function


    ''' <summary>
    ''' Finds the holder name for a card in two steps: CardDB first, then a visitor source only when
    ''' CardDB has no row. With the FVMSEnable setting on, it queries the visitor system's view
    ''' through its own connection; otherwise it reads VisitorDetails on the main connection. Any
    ''' exception in either step gives "".
    ''' </summary>
    Public Function GetCardName(ByVal CardNo As String) As String
        Dim foundInCardDB As Boolean = True
        Dim CardName As String = ""
        Dim conn As New SqlConnection(My.Settings.ConnStr.ToString)

        Try
            conn.Open()
            Dim cmdCard As New SqlCommand("Select NAME from CardDB WHere CardNo = @CardNo", conn)
            cmdCard.Parameters.AddWithValue("@CardNo", If(CardNo, ""))
            Dim drCard As SqlDataReader = cmdCard.ExecuteReader
            If drCard.Read() Then
                CardName = drCard("NAME").ToString
            Else
                foundInCardDB = False
            End If
            ' The reader must be closed before cmdVisitor runs on the same connection, because a
            ' SqlConnection allows only one open reader.
            drCard.Close()

            If Not foundInCardDB Then
                'change to get visitor system db name
                If My.Settings.FVMSEnable Then
                    ' The main connection is closed before the visitor system connection opens, so
                    ' only one is held at a time; the outer Finally closes it again, and Close on
                    ' an already closed SqlConnection does nothing.
                    conn.Close()

                    Dim conn1 As New SqlConnection(My.Settings.FVMSConnStr.ToString)
                    Try
                        conn1.Open()

                        ' Val(CardNo) turns the text into a number before it goes into the query,
                        ' so leading zeros are dropped: "0000012345" becomes 12345. Only visits
                        ' with no check-out time count, so a visitor card that has been checked
                        ' out no longer resolves to a name.
                        Dim cmd As New SqlCommand("select VisitorName from VisitorCheckInOut_View Where CardNo='" & Val(CardNo) & "' AND CheckOutDateTime is null", conn1)

                        drCard = cmd.ExecuteReader
                        If drCard.Read() Then
                            CardName = drCard("VisitorName").ToString
                        Else
                            CardName = ""
                        End If
                    Finally
                        conn1.Close()
                    End Try
                Else

                    Dim cmdVisitor As New SqlCommand("Select NAME from VisitorDetails WHere CardNo = @CardNo", conn)
                    cmdVisitor.Parameters.AddWithValue("@CardNo", If(CardNo, ""))
                    drCard = cmdVisitor.ExecuteReader
                    If drCard.Read() Then
                        CardName = drCard("NAME").ToString
                    Else
                        CardName = ""
                    End If
                End If

            End If

            ' Closes whichever reader was opened last: the CardDB reader again when the card was
            ' found, or the visitor reader otherwise.
            drCard.Close()
            Return CardName

        Catch ex As Exception
            Return ""
        Finally
            conn.Close()
            conn.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Maps a temporary card number to its original card number in tblTempCard. No matching row
    ''' gives "", while an error hands the input CardNo back unchanged.
    ''' </summary>
    Public Function GetTempCardNo(ByVal CardNo As String) As String
        Dim bolTempCard As Boolean = True
        Dim OriginalCardNo As String = ""
        Dim conn As New SqlConnection(My.Settings.ConnStr.ToString)

        Try
            conn.Open()

            Dim cmdCard As New SqlCommand("Select OriCardNo from tblTempCard WHere TempCardNo = @TempCardNo", conn)
            cmdCard.Parameters.AddWithValue("@TempCardNo", If(CardNo, ""))
            Dim drCard As SqlDataReader = cmdCard.ExecuteReader
            If drCard.Read() Then
                OriginalCardNo = drCard("OriCardNo").ToString
            End If
            drCard.Close()

            Return OriginalCardNo

        Catch ex As Exception
            Return CardNo
        Finally
            conn.Close()
            conn.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Reads the photo column of the card's CardDB row as a byte array; visitor tables are not
    ''' consulted, and a failed query gives Nothing.
    ''' </summary>
    Public Function GetCardImage(ByVal CardNo As String) As Byte()
        Dim foundInCardDB As Boolean = True
        Dim CardImage As Byte()
        Dim conn As New SqlConnection(My.Settings.ConnStr.ToString)

        Try
            conn.Open()
            Dim cmdSQL As New SqlCommand("Select photo from CardDB WHere CardNo = @CardNo", conn)
            cmdSQL.Parameters.AddWithValue("@CardNo", If(CardNo, ""))
            Dim DR As SqlDataReader = cmdSQL.ExecuteReader
            If DR.Read() Then
                ' The column value is assigned straight to Byte(); a NULL photo comes back as
                ' DBNull, the conversion throws, and the Catch turns that into Nothing.
                CardImage = DR("Photo")
            Else
                foundInCardDB = False
            End If
            DR.Close()

            Return CardImage

        Catch ex As Exception
            Return Nothing
        Finally
            conn.Close()
            conn.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' True only when a Controller row for this TagName exists and its Controller_15 text is
    ''' exactly "1"; "0", empty, any other text, no row or an error all give False.
    ''' </summary>
    Public Function GetFalcoLook(ByVal tagname As String) As Boolean
        Dim bolLook As Boolean = False

        Dim conn As New SqlConnection(My.Settings.ConnStr.ToString)
        Try
            conn.Open()
            Dim cmdSQL As New SqlCommand("Select Controller_15 from Controller WHere TagName = @TagName", conn)
            cmdSQL.Parameters.AddWithValue("@TagName", If(tagname, ""))
            Dim DR As SqlDataReader = cmdSQL.ExecuteReader
            If DR.Read() Then
                If DR("Controller_15").ToString = "1" Then
                    bolLook = True
                Else
                    bolLook = False
                End If
            Else
                bolLook = False
            End If
            DR.Close()
            Return bolLook

        Catch ex As Exception
            Return False
        Finally
            conn.Close()
            conn.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Returns the largest ID in tbltransaction. On an empty table Max(ID) is NULL, ToString gives
    ''' "" and Val("") is 0, so an empty table and a failed query both give 0.
    ''' </summary>
    Public Function GetCurrentTransactionID() As Long
        Dim CurrentTransactionID As String = "0"

        Dim conn As New SqlConnection(My.Settings.ConnStr.ToString)
        Try
            conn.Open()

            Dim cmdSQL As New SqlCommand("Select Max(ID) from tbltransaction", conn)
            Dim drSQL As SqlDataReader = cmdSQL.ExecuteReader
            If drSQL.Read Then
                CurrentTransactionID = drSQL.Item(0).ToString
            End If
            drSQL.Close()
            Return Val(CurrentTransactionID)

        Catch ex As Exception
            Return "0"
        Finally
            conn.Close()
            conn.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Resolves an alarm input to a display name in two steps. It first takes the TagName of the
    ''' AlarmPoints row for this controller and point. If that gives nothing, it takes the InputName
    ''' of the tblIOInput row whose TagName equals the Controller argument and whose InputPoint
    ''' equals PointNo.
    ''' </summary>
    Public Function GetAlarmZone(ByVal Controller As String, ByVal PointNo As String) As String
        Dim AlarmName As String = ""

        Dim conn As New SqlConnection(My.Settings.ConnStr.ToString)
        Try
            conn.Open()
            Dim cmdAlarm As New SqlCommand("Select TagName from AlarmPoints WHere Controller = @Controller AND PointNo = @PointNo", conn)
            cmdAlarm.Parameters.AddWithValue("@Controller", If(Controller, ""))
            cmdAlarm.Parameters.AddWithValue("@PointNo", If(PointNo, ""))
            Dim drAlarm As SqlDataReader = cmdAlarm.ExecuteReader
            If drAlarm.Read() Then
                AlarmName = drAlarm("TAGNAME").ToString
            End If
            drAlarm.Close()

            ' The fallback also runs when an AlarmPoints row exists but its TagName is empty,
            ' because the test is on the resulting text, not on whether a row was read.
            If AlarmName = "" Then

                Dim cmdAlarm1 As New SqlCommand("Select InputName from tblIOInput WHere TagName = @TagName AND InputPoint = @InputPoint", conn)
                cmdAlarm1.Parameters.AddWithValue("@TagName", If(Controller, ""))
                cmdAlarm1.Parameters.AddWithValue("@InputPoint", If(PointNo, ""))
                Dim drAlarm1 As SqlDataReader = cmdAlarm1.ExecuteReader
                If drAlarm1.Read() Then
                    AlarmName = drAlarm1("InputName").ToString
                End If
                drAlarm1.Close()
            End If
            Return AlarmName
        Catch ex As Exception
            Return ""
        Finally
            conn.Close()
            conn.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Classifies a card as "0" when CardDB has a row for it, "1" when it is found only in the
    ''' visitor source, and "0" when it is found nowhere; any error gives "". It follows the same
    ''' two-step path as GetCardName but reads no names.
    ''' </summary>
    Public Function GetCardType(ByVal CardNo As String) As String
        Dim foundInCardDB As Boolean = True
        Dim CardType As String = ""
        Dim conn As New SqlConnection(My.Settings.ConnStr.ToString)

        Try
            conn.Open()
            Dim cmdCard As New SqlCommand("Select NAME from CardDB WHere CardNo = @CardNo", conn)
            cmdCard.Parameters.AddWithValue("@CardNo", If(CardNo, ""))
            Dim drCard As SqlDataReader = cmdCard.ExecuteReader
            If drCard.Read() Then
                CardType = "0"
            Else
                foundInCardDB = False
            End If
            drCard.Close()

            If Not foundInCardDB Then
                If My.Settings.FVMSEnable Then
                    conn.Close()
                    Dim conn1 As New SqlConnection(My.Settings.FVMSConnStr.ToString)
                    Try
                        conn1.Open()

                        ' Unlike GetCardName, this takes the newest visit by ID whether or not it
                        ' was checked out, so a card used by any past visitor is typed "1". Val
                        ' again drops leading zeros from the card number.
                        Dim cmd As New SqlCommand("select Top 1 VisitorName from VisitorCheckInOut_View Where CardNo='" & Val(CardNo) & "' order by ID desc", conn1)

                        drCard = cmd.ExecuteReader
                        If drCard.Read() Then
                            CardType = "1"
                        Else
                            CardType = "0"
                        End If
                    Finally
                        conn1.Close()
                    End Try

                Else


                    Dim cmdVisitor As New SqlCommand("Select NAME from VisitorDetails WHere CardNo = @CardNo", conn)
                    cmdVisitor.Parameters.AddWithValue("@CardNo", If(CardNo, ""))
                    drCard = cmdVisitor.ExecuteReader
                    If drCard.Read() Then
                        CardType = "1"
                    Else
                        CardType = "0"
                    End If
                End If

            End If


            drCard.Close()
            Return CardType

        Catch ex As Exception
            Return ""
        Finally
            conn.Close()
            conn.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Clears the on-screen event list and logs the action, then sets Active to False before True
    ''' so the server is stopped and started again.
    ''' </summary>
    Private Sub ClearEventListToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearEventListToolStripMenuItem.Click
        ListView1.Items.Clear()
        Call SystemLog("Manual Reactive TS Server")
        TransServerObj.Active = False
        TransServerObj.Active = True
    End Sub

    Private Sub btnEnable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnable.Click
        ' The server is switched on only when a test connection to the database opens; otherwise
        ' the buttons and status label stay as they were.
        If CheckConnection() Then
            TransServerObj.Active = True
            btnEnable.Enabled = False
            btnDisable.Enabled = True
            lblStatus.Text = "Status : Online"
        Else
            MsgBox("Fail to establish the connection to DB Server", MsgBoxStyle.Exclamation, "System")
        End If
    End Sub

    Private Sub btnDisable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDisable.Click
        TransServerObj.Active = False
        btnEnable.Enabled = True
        btnDisable.Enabled = False
        lblStatus.Text = "Status : Offline"
    End Sub


    Private Sub timersys_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timersys.Tick
        ' HH gives a 24-hour hour, shown next to the AM/PM marker from tt.
        lblSystemdate.Text = Format(Now, "dddd, dd MMM yyyy HH:mm:ss tt")
    End Sub

    ''' <summary>
    ''' True only when the first row of tblGlobalUtility has the text "1" in tblGlobalUtility_15. An
    ''' empty or whitespace-only value, a missing row or an error all give False. The value is
    ''' trimmed only for the empty test, so " 1" gives False.
    ''' </summary>
    Private Function CheckWebStatus() As Boolean
        Dim PWebStatus As String
        Dim conn As New SqlConnection(My.Settings.ConnStr.ToString)
        Try

            PWebStatus = ""
            conn.Open()
            Dim cmdSQL As New SqlCommand("SELECT * FROM tblGlobalUtility", conn)
            Dim dr As SqlDataReader = cmdSQL.ExecuteReader
            If dr.Read Then
                If dr("tblGlobalUtility_15").ToString.Trim = "" Then
                    PWebStatus = ""
                Else
                    PWebStatus = dr("tblGlobalUtility_15").ToString
                End If
            Else
                PWebStatus = ""
            End If
            dr.Close()
            conn.Close()

            If PWebStatus = "1" Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            Return False
        Finally
            conn.Close()
        End Try
    End Function
    Private Sub TimerCheckDB_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerCheckDB.Tick
        ' The timer stays off while a reconnect is tried. It is re-armed while the counter is still
        ' below 5 and after a failed reconnect, so the next tick tries again.
        TimerCheckDB.Enabled = False
        Call SystemLog("DB Down ! ")
        If SQLFailConnectCounter >= 5 Then
            ' A fresh connection is opened only as a probe. On success the server goes online, the
            ' counter is reset and the timer stays off, so the probing stops.
            Dim conn As New SqlConnection(My.Settings.ConnStr.ToString)
            Try

                conn.Open()

                Dim lvw As New ListViewItem(New String() {Format(Now, "yyyy/MM/dd HH:mm:ss").ToString, "System", "DB", "FFFFFFFFFF", "", "DB Connected"}, -1, Color.Empty, Color.Blue, Nothing)
                ListView1.Items.AddRange(New ListViewItem() {lvw})
                ListView1.Refresh()
                TransServerObj.Active = True
                btnEnable.Enabled = False
                btnDisable.Enabled = True
                lblStatus.Text = "Status : Online"

                SQLFailConnectCounter = 0
                TimerCheckDB.Enabled = False

            Catch ex As Exception
                ' On failure the server is taken offline and the list gets a red entry; the timer
                ' is re-armed, so each later tick probes again while the counter stays at 5 or
                ' more.
                Dim lvw As New ListViewItem(New String() {Format(Now, "yyyy/MM/dd HH:mm:ss").ToString, "System", "DB", "FFFFFFFFFF", "", "DB Connection Down"}, -1, Color.Empty, Color.Red, Nothing)
                ListView1.Items.AddRange(New ListViewItem() {lvw})
                ListView1.Refresh()
                TransServerObj.Active = False
                btnEnable.Enabled = True
                btnDisable.Enabled = False
                lblStatus.Text = "Status : Offline"
                TimerCheckDB.Enabled = True
            Finally
                conn.Close()
            End Try
        Else
            TimerCheckDB.Enabled = True
        End If
    End Sub


    ''' <summary>
    ''' Tests only whether a connection to the main database opens; nothing is queried.
    ''' </summary>
    Public Function CheckConnection() As Boolean
        Dim Sqlconn As SqlConnection = New SqlConnection(My.Settings.ConnStr.ToString)
        CheckConnection = False
        Try
            Sqlconn.Open()
            CheckConnection = True
        Catch ex As Exception
            CheckConnection = False
        Finally
            Sqlconn.Close()
        End Try
    End Function

    ''' <summary>
    ''' Rewrites negative card numbers in the local Access file sampledata.mdb. It reads each
    ''' distinct CardNo starting with "-" from tblTransactionUnknown, skips "-0000000001", and
    ''' converts the rest through UpdateNegativeCard2. The count shown is of distinct card numbers
    ''' processed, not of rows changed. An exception from any update ends the loop and shows its
    ''' message, and earlier updates stay in place.
    ''' </summary>
    Private Sub NegativeCardNoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NegativeCardNoToolStripMenuItem.Click
        If MsgBox("Are you sure to update the card no now ?", MsgBoxStyle.OkCancel, "Card No") = MsgBoxResult.Cancel Then
            Exit Sub
        End If

        Dim oleConn As New OleDb.OleDbConnection(("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=sampledata.mdb"))
        Try
            oleConn.Open()


            Dim strSQL As String = "SELECT DISTINCT CARDNO FROM tblTransactionUnknown WHERE (CardNo LIKE '-%')"

            Dim da As New OleDb.OleDbDataAdapter(strSQL, oleConn)
            Dim ds As New DataSet
            da.Fill(ds, "Card")

            Dim iCount As Integer = 0
            For i As Long = 0 To ds.Tables("Card").Rows.Count - 1
                If ds.Tables("Card").Rows(i)("CardNo").ToString <> "-0000000001" Then
                    UpdateNegativeCard2(ds.Tables("Card").Rows(i)("CardNo"))
                    iCount = iCount + 1
                End If
            Next

            MsgBox(iCount & " record updated.", MsgBoxStyle.Information, "HotFix CardNo")
        Catch ex As Exception
            MsgBox(ex.Message.ToString)
        Finally
            oleConn.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Applies the rewrite below to every tbltransaction row whose CardNo equals acardno exactly.
    ''' There is no Catch, so errors reach the caller, and True means only that no exception
    ''' occurred.
    ''' </summary>
    Public Function UpdateNegativeCard(ByVal acardno As String) As Boolean

        Dim strSQL As String = "UPDATE tbltransaction set "

        ' The signed number is read back as unsigned 32 bits and padded to ten digits. For
        ' "-0000000002", CLng gives -2, GetBytes gives its eight bytes low byte first on a
        ' little-endian machine, and ToUInt32 of the first four gives 4294967294, written as
        ' "4294967294". Input that is not a number makes CLng throw before the connection opens.
        strSQL = strSQL & "CardNo = '" & Format(BitConverter.ToUInt32(BitConverter.GetBytes(CLng(acardno)), 0), "0000000000") & "' "

        strSQL = strSQL & " Where CardNo=@CardNo"

        Dim conn As New SqlConnection(My.Settings.ConnStr.ToString)

        Try
            conn.Open()

            Dim cmd As New SqlCommand(strSQL, conn)
            cmd.Parameters.AddWithValue("@CardNo", acardno)

            cmd.ExecuteNonQuery()

        Finally
            conn.Close()
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Same conversion as UpdateNegativeCard, applied to tblTransactionUnknown in sampledata.mdb.
    ''' The OLE DB provider binds parameters by position, so the "?" placeholder takes the single
    ''' value added below whatever its name.
    ''' </summary>
    Public Function UpdateNegativeCard2(ByVal acardno As String) As Boolean

        Dim strSQL As String = "UPDATE tblTransactionUnknown set "

        strSQL = strSQL & "CardNo = '" & Format(BitConverter.ToUInt32(BitConverter.GetBytes(CLng(acardno)), 0), "0000000000") & "' "

        strSQL = strSQL & " Where CardNo=?"

        Dim conn As New OleDb.OleDbConnection(("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=sampledata.mdb"))

        Try
            conn.Open()

            Dim cmd As New OleDb.OleDbCommand(strSQL, conn)
            cmd.Parameters.AddWithValue("?", acardno)

            cmd.ExecuteNonQuery()

        Finally
            conn.Close()
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Shows the row count of tblTransaction; Val turns the Count(*) result into the integer shown,
    ''' and an error is reported in a message box instead.
    ''' </summary>
    Private Sub ShowRecordCountToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowRecordCountToolStripMenuItem.Click
        Dim IRecordCount As Integer
        Dim conn As New SqlConnection(My.Settings.ConnStr.ToString)
        Try

            conn.Open()
            Dim cmd As New SqlCommand("SELECT Count(*) FROM  tblTransaction", conn)
            Dim dr As SqlDataReader = cmd.ExecuteReader()

            If dr.Read() Then
                IRecordCount = Val(dr.Item(0))
            End If

            dr.Close()
            conn.Close()

            MsgBox("Total Transaction Record : " & IRecordCount, MsgBoxStyle.Information, "Record Count")

        Catch ex As Exception
            MsgBox("Check Record Count : " & ex.Message.ToString, MsgBoxStyle.Exclamation, "System")
        Finally
            conn.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Deletes every row of tblTransaction after a Yes answer; ExecuteNonQuery returns the number
    ''' of rows removed, and that number is shown.
    ''' </summary>
    Private Sub ClearTableTransactionToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearTableTransactionToolStripMenuItem.Click
        If MsgBox("Are you sure to reset or delete all the transaction data ? ", MsgBoxStyle.YesNo, "Confirm Dialog") <> MsgBoxResult.Yes Then Exit Sub
        Dim sqlConnect As SqlConnection = New SqlConnection(My.Settings.ConnStr.ToString)
        Try

            sqlConnect.Open()
            Dim StrSQL As String = "DELETE FROM tblTransaction"

            Dim cmdDelete As SqlCommand = New SqlCommand(StrSQL, sqlConnect)
            Dim reccount As Integer = cmdDelete.ExecuteNonQuery
            sqlConnect.Close()
            sqlConnect.Dispose()
            MsgBox(reccount & " record deleted !")
        Catch ex As Exception
            MsgBox(ex.Message.ToString)
        Finally
            sqlConnect.Close()
        End Try
    End Sub

    Private Sub AutoInsertEventToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AutoInsertEventToolStripMenuItem.Click
        ' Calls SaveTrans with the same fixed arguments 11 times (0 To 10). i Mod 100 is zero only
        ' when i is 0, so DoEvents runs on iterations 1 to 10 and lets the form repaint during the
        ' loop.
        For i As Integer = 0 To 10
            SaveTrans(408, "192.168.0.221", 0, 2008, 10, 13, 9, 10, 20, 2150000000, 50)
            ListView1.Refresh()
            If (i Mod 100 <> 0) Then
                Application.DoEvents()
            End If
        Next
        MsgBox("finish")
    End Sub

    Private Sub AutoInsertAlarmEventToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AutoInsertAlarmEventToolStripMenuItem.Click
        ' Same pattern as the handler above with a different fixed argument set, run 3 times;
        ' DoEvents runs on iterations 1 and 2.
        For i As Integer = 0 To 2
            SaveTrans(408, "192.168.1.118", 0, 2008, 10, 13, 9, 10, 20, 1, 37)
            ListView1.Refresh()
            If (i Mod 100 <> 0) Then
                Application.DoEvents()
            End If
        Next
        MsgBox("finish")
    End Sub

End Class
