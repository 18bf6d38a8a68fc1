' Audits the cards stored on an access controller against the card database. On load, the
' controller tag names fill a combo box. Button1 looks up the selected controller's IP and door
' number with GetIPDoor, then loads every card whose access level maps to that controller. It asks
' the device for each card's record and lists the card with its database and device time zones,
' red when they differ. Button2 clears the list, which otherwise keeps growing across audits.
Imports FalcoNetworkLib
Imports System.Text
Imports System.Data
Imports System.Data.SqlClient
Imports System.Math
Imports System.Collections.Generic
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal
Public Class DBCardAudit

    Private Sub DBCardAudit_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        LoadController()
    End Sub
    ''' <summary>
    ''' Refills the combo from the Controller table in TagName order and selects the first entry
    ''' when nothing is selected yet.
    ''' </summary>
    Protected Sub LoadController()
        cboController.Items.Clear()

        Dim Conn As SqlConnection = New SqlConnection(My.Settings.ConnStr.ToString)
        Conn.Open()
        Try
            Dim SqlText As String
            Dim cmd As SqlCommand
            Dim rdr As SqlDataReader
            SqlText = ""
            SqlText = "Select TagName from Controller Order By TagName"
            cmd = New SqlCommand(SqlText, Conn)
            rdr = cmd.ExecuteReader
            While rdr.Read
                cboController.Items.Add(rdr("TagName").ToString)
            End While
            rdr.Close()

            ' With no controllers, setting SelectedIndex to 0 throws. The Catch swallows it, and
            ' Finally still closes the connection even though Exit Sub runs first.
            If cboController.Text = "" Then
                cboController.SelectedIndex = 0
            End If

        Catch ex As Exception
            Exit Sub
        Finally
            Conn.Close()
        End Try
        

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim sSQL As String
        Dim sDoorNo As String
        Dim sIP As String
        Dim cn As SqlConnection
        Dim da As SqlDataAdapter
        Dim ds As DataSet
        Dim iReturn As Integer
        Dim I As Integer
        Dim msg As String
        Dim cmdDevice As FalcoCommandClient
        Dim CardDb As CardDbStruct
        Dim iCardNo32bit As Integer
        Dim CardTZ As String
        Dim lCardNo As Long

        Dim TotalAbnormal As Integer
        Dim TotalNormal As Integer


        Try


            ' The inner query renames columns, so the outer WHERE can filter on DoorName, which is
            ' the access level's controller name. The selected tag name is bound as a parameter.
            sSQL = "Select CardNo,Name, AccessLevel,DoorName, TZNo,StaffNo,Department from (SELECT  CardNo,Name, AccessLevel, AccessControllerTmp As DoorName, TZNo,Region As StaffNo,DepartmentDescription As Department"
            sSQL &= " FROM  CardDB Left Join  AccessNoTmptbl on CardDB.AccessLevel =  AccessNoTmptbl.AccessNoCardDBTmp Left Join Departmenttbl on CardDB.DepartmentID_ = Departmenttbl.DepartmenID )  as AllCardAccess"
            sSQL = sSQL & " where DoorName = @DoorName "

            ' GetIPDoor overwrites this ByRef only when it reads a matching row. If no row matches
            ' or the lookup fails, door 0 is used, together with an empty IP.
            sDoorNo = "0"
            sIP = GetIPDoor(cboController.Text, sDoorNo)
            cn = New SqlConnection(My.Settings.ConnStr.ToString)
            cn.Open()
            da = New SqlDataAdapter(sSQL, cn)
            da.SelectCommand.Parameters.AddWithValue("@DoorName", cboController.Text)
            ds = New DataSet
            da.Fill(ds, "DoorCard")
            iReturn = 0
            cmdDevice = New FalcoCommandClient
            lbltotalcard.Text = ds.Tables("DoorCard").Rows.Count
            For I = 0 To ds.Tables("DoorCard").Rows.Count - 1

                msg = ""

                ' Card numbers above Int32.MaxValue keep only their low four bytes, read as a
                ' signed Int32. For example, 3000000000 becomes 3000000000 - 4294967296 =
                ' -1294967296.
                If Val(ds.Tables("DoorCard").Rows.Item(I).Item("CardNo").ToString) > Int32.MaxValue Then
                    lCardNo = Val(ds.Tables("DoorCard").Rows.Item(I).Item("CardNo").ToString)
                    iCardNo32bit = BitConverter.ToInt32(BitConverter.GetBytes(lCardNo), 0)
                Else
                    iCardNo32bit = Val(ds.Tables("DoorCard").Rows.Item(I).Item("CardNo").ToString)
                End If

                ' A nonzero return means the device gave no record. CardDb is then ignored, and
                ' the text "Fail Upload" goes into the device time-zone column.
                iReturn = cmdDevice.FalcoQuickGetCardDb(sIP, "2003", Val(sDoorNo), iCardNo32bit, CardDb, msg)

                If iReturn <> 0 Then
                    CardTZ = "Fail Upload"
                Else
                    CardTZ = CardDb.AccessTimeZone
                End If

                ' Both sides go through Val, so "01" and "1" match. A card the controller did not
                ' return is always abnormal, whatever the database's TZ.
                If iReturn = 0 AndAlso Val(CardTZ) = Val(ds.Tables("DoorCard").Rows.Item(I).Item("TZNo").ToString) Then
                    'Normal
                    TotalNormal = TotalNormal + 1

                    ListView1.BeginUpdate()
                    ' Columns are card number, access level, database TZ and device TZ. The row
                    ' keeps the default text colour (Color.Empty) on white.
                    Dim item As ListViewItem = New ListViewItem(New String() {ds.Tables("DoorCard").Rows.Item(I).Item("CardNo").ToString, ds.Tables("DoorCard").Rows.Item(I).Item("AccessLevel").ToString, ds.Tables("DoorCard").Rows.Item(I).Item("TZNo").ToString, CardTZ}, -1, Color.Empty, Color.White, Nothing)
                    ListView1.Items.AddRange(New ListViewItem() {item})
                    ListView1.EndUpdate()
                Else
                    'Abnormal
                    TotalAbnormal = TotalAbnormal + 1

                    ListView1.BeginUpdate()
                    ' The same four columns, in red text, mark a time-zone mismatch or a failed
                    ' read.
                    Dim item As ListViewItem = New ListViewItem(New String() {ds.Tables("DoorCard").Rows.Item(I).Item("CardNo").ToString, ds.Tables("DoorCard").Rows.Item(I).Item("AccessLevel").ToString, ds.Tables("DoorCard").Rows.Item(I).Item("TZNo").ToString, CardTZ}, -1, Color.Red, Color.White, Nothing)
                    ListView1.Items.AddRange(New ListViewItem() {item})
                    ListView1.EndUpdate()

                End If

            Next
            ' The client is released here only when it is a COM wrapper. The release is skipped if
            ' an exception jumps to the Catch.
            If Marshal.IsComObject(cmdDevice) Then Marshal.ReleaseComObject(cmdDevice)
            cn.Close()

            lblNormal.Text = TotalAbnormal
            lblAbnormal.Text = TotalNormal

        Catch Err As Exception
            MsgBox(Err.Message.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Returns Controller_01 as the controller's address and sets DoorId to Controller_02 for the
    ''' matching tag. It returns an empty string, leaving DoorId untouched, when no row matches or
    ''' any error occurs.
    ''' </summary>
    Public Function GetIPDoor(ByVal TagName As String, ByRef DoorId As String) As String
        Dim ConnPoint As SqlConnection = New SqlConnection(My.Settings.ConnStr.ToString())
        Dim ReturnValue As String
        Try
            ConnPoint.Open()
            Dim Result As String
            Dim CmdPoint As SqlCommand = New SqlCommand("Select Controller_01,Controller_02 from Controller Where TagName = @TagName", ConnPoint)
            ' A Nothing tag is sent as an empty string, so the parameter always has a value.
            CmdPoint.Parameters.AddWithValue("@TagName", If(TagName, ""))
            Dim ReaderPoint As SqlDataReader = CmdPoint.ExecuteReader()
            If ReaderPoint.Read() = True Then
                Result = ReaderPoint("Controller_01").ToString
                DoorId = ReaderPoint("Controller_02").ToString
            Else
                Result = ""
            End If
            ReaderPoint.Close()
            ConnPoint.Close()
            ReturnValue = Result
        Catch ex As Exception
            ReturnValue = ""
        Finally
            ConnPoint.Close()
            ConnPoint.Dispose()
        End Try
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Only the list is cleared. The total and count labels keep the last audit's values.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ListView1.Items.Clear()
    End Sub
End Class
