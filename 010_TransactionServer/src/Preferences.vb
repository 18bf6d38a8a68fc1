' Edits the server's settings and alert options, which live in two places: the two SQL Server
' logins, guard tour, FVMS, CCTV, T/A log, restart and sync options are kept in My.Settings, while
' the SMTP, e-mail, SMS and CCTV server code fields are kept in Table39 of the DataDB database.
' Preferences_Load fills every field from both stores, and btnSave_Click validates, writes both
' back and then closes the form. The test buttons act on the field values as currently typed, not
' on what has been saved. btnStart_Click and btnsync_Click call into the parent Form1, which
' SetParent must supply first. btnExport_Click writes transactions in a date range to a text file
' in the T/A log folder.
Imports System.IO.Ports
Imports System.Data.SqlClient
Imports System.IO
Partial Public Class Preferences
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Parent form given by SetParent; it stays Nothing until then, and btnStart_Click and
    ''' btnsync_Click both call through it.
    ''' </summary>
    Private mainForm As Form1

    Public Sub SetParent(ByVal frm As Form1)
        mainForm = frm
    End Sub

    ''' <summary>
    ''' Shows in each field what btnSave_Click stores from it: the settings, then the Table39 row.
    ''' </summary>
    Private Sub Preferences_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' SqlConnectionStringBuilder maps the server/uid/pwd keywords written by btnSave_Click
        ' onto DataSource, UserID and Password, so each login field gets its own part of the saved
        ' string.
        Dim connDAS As New SqlConnectionStringBuilder(My.Settings.ConnStr)
        cboInstances.Text = connDAS.DataSource
        txtLoginID2.Text = connDAS.UserID
        txtLoginPass2.Text = connDAS.Password
        Dim connFVMS As New SqlConnectionStringBuilder(My.Settings.FVMSConnStr)
        cboInstances2.Text = connFVMS.DataSource
        txtFVMSLoginID.Text = connFVMS.UserID
        txtFVMSLoginPass.Text = connFVMS.Password

        ' Both "Yes" and "True" count as checked here, but btnSave_Click only ever writes "True"
        ' or "False".
        chkGuardTour.Checked = My.Settings.GTMode = "Yes" Or My.Settings.GTMode = "True"
        chkFVMS.Checked = My.Settings.FVMSEnable
        chkAutoDeleteCard.Checked = My.Settings.AutoDeleteVisitorCard
        ' CCTVAutoStart is held as text, so only the exact string "True" checks the box.
        chkAutoStart.Checked = My.Settings.CCTVAutoStart = "True"
        txtCCTVIP.Text = My.Settings.CCTVIP
        txtCCTVPort.Text = My.Settings.CCTVPortNo
        chkLogTA.Checked = My.Settings.TALogEnable
        txtPathTALog.Text = My.Settings.TALogLocation
        chkRestartTS.Checked = My.Settings.RestartEnable
        cboRestartHour.Text = My.Settings.RestartHour
        cboRestartMinute.Text = My.Settings.RestartMinute
        ' RestartDelay and ChkSendDateTime are written back by btnSave_Click as CStr of these
        ' control values and are read back into Value here.
        txtRestartDelay.Value = My.Settings.RestartDelay
        txtDateTimeSync.Value = My.Settings.ChkSendDateTime

        ' With the database out of reach the Table39 fields keep their defaults, so that the
        ' server can still be corrected here.
        Dim sqlconn As New SqlConnection(My.Settings.ConnStr.ToString)
        Try
            sqlconn.Open()
            ' Only the first row is read; the UPDATE in btnSave_Click has no WHERE clause and
            ' writes every row, so what is shown matches what is saved only while the table has
            ' one row.
            Dim dr As SqlDataReader = New SqlCommand("Select * from Table39", sqlconn).ExecuteReader
            If dr.Read Then
                ' The position of the stored code in M, N, D, E matches the item order that
                ' btnSave_Click maps back; e.g. "D" gives index 2. An unknown or empty code gives
                ' -1, which leaves nothing selected, and saving then writes "".
                cboCCTVServer.SelectedIndex = Array.IndexOf(New String() {"M", "N", "D", "E"}, dr.Item("Table39_09").ToString)
                txtSMTPServer.Text = dr.Item("Table39_10").ToString
                ' Flags are stored as the text "TRUE" or "FALSE", matching the IIf calls in
                ' btnSave_Click; the comparison is case-sensitive, so "true" reads as unchecked.
                chkSMTPAuthentication.Checked = dr.Item("Table39_11").ToString = "TRUE"
                txtSmtpUserName.Text = dr.Item("Table39_12").ToString
                txtSmtpPass.Text = dr.Item("Table39_13").ToString
                chkSendEmail.Checked = dr.Item("Table39_14").ToString = "TRUE"
                txtEmail1.Text = dr.Item("Table39_15").ToString
                txtEmail2.Text = dr.Item("Table39_16").ToString
                txtEmail3.Text = dr.Item("Table39_17").ToString
                txtEmail4.Text = dr.Item("Table39_18").ToString
                txtEmail5.Text = dr.Item("Table39_19").ToString
                txtSMSServiceCenter.Text = dr.Item("Table39_20").ToString
                txtSIMPhoneNo.Text = dr.Item("Table39_21").ToString
                txtSIMPinNo.Text = dr.Item("Table39_22").ToString
                ' The COM port is applied only when the column is numeric, so a blank or text
                ' value leaves the control as designed instead of failing the assignment.
                If IsNumeric(dr.Item("Table39_23")) Then cboComPort.Value = dr.Item("Table39_23")
                chkSendSMS.Checked = dr.Item("Table39_24").ToString = "TRUE"
                txtPhone1.Text = dr.Item("Table39_25").ToString
                txtPhone2.Text = dr.Item("Table39_26").ToString
                txtPhone3.Text = dr.Item("Table39_27").ToString
                txtPhone4.Text = dr.Item("Table39_28").ToString
                txtPhone5.Text = dr.Item("Table39_29").ToString
                txtSMTPPort.Text = dr.Item("Table39_31").ToString
                chkSMTPSSL.Checked = dr.Item("Table39_36").ToString = "TRUE"
            End If
            dr.Close()
        Catch ex As Exception
        Finally
            ' Because the catch is empty, a failure part way through, such as a missing column,
            ' leaves the fields before it filled and the rest at their defaults, and the form
            ' still opens.
            sqlconn.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Closes without saving; any CCTV settings that btnStart_Click already persisted stay saved.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        ' Only the DataDB login and the CCTV address and port are required; the FVMS login fields
        ' may be blank and are saved as they are.
        If cboInstances.Text = "" Then
            MsgBox("Please enter the Door Access DB Server Name ! ", MsgBoxStyle.Critical, "System")
            cboInstances.Focus()
            Exit Sub
        End If
        If txtLoginID2.Text = "" Then
            MsgBox("Please enter the DB Login ID ! ", MsgBoxStyle.Critical, "System")
            txtLoginID2.Focus()
            Exit Sub
        End If
        If txtLoginPass2.Text = "" Then
            MsgBox("Please enter the DB Login Password ! ", MsgBoxStyle.Critical, "System")
            txtLoginPass2.Focus()
            Exit Sub
        End If
        If txtCCTVIP.Text = "" Then
            MsgBox("Please enter the NUUO Server IP ! ", MsgBoxStyle.Critical, "System")
            txtCCTVIP.Focus()
            Exit Sub
        End If
        If txtCCTVPort.Text = "" Then
            MsgBox("Please enter the NUUO Server IP Port No ! ", MsgBoxStyle.Critical, "System")
            txtCCTVPort.Focus()
            Exit Sub
        End If
        Dim strCCTVServer As String
        strCCTVServer = ""
        ' Reverses the mapping in Preferences_Load; e.g. index 1 gives "N", and no selection (-1)
        ' leaves the empty string.
        Select Case cboCCTVServer.SelectedIndex
            Case 0
                strCCTVServer = "M"
            Case 1
                strCCTVServer = "N"
            Case 2
                strCCTVServer = "D"
            Case 3
                strCCTVServer = "E"
        End Select

        If chkGuardTour.Checked = True Then
            My.Settings.GTMode = "True"
        Else
            My.Settings.GTMode = "False"
        End If

        ' Field text is inserted as typed between fixed keywords, and the database is always
        ' DataDB; e.g. "server=HOST;uid=USER;pwd=PASS;database=DataDB". Preferences_Load parses
        ' this same form back.
        Dim connstrDataDB As String
        connstrDataDB = ""
        connstrDataDB = connstrDataDB & "server=" & Me.cboInstances.Text & ";"
        connstrDataDB = connstrDataDB & "uid=" & Me.txtLoginID2.Text & ";"
        connstrDataDB = connstrDataDB & "pwd=" & Me.txtLoginPass2.Text & ";"
        connstrDataDB = connstrDataDB & "database=DataDB"

        ' ConnStr is replaced before the UPDATE below, so Table39 is written on the server just
        ' entered, not the one the form loaded from.
        My.Settings.ConnStr = connstrDataDB

        Dim connstrFVMS As String
        connstrFVMS = ""
        connstrFVMS = connstrFVMS & "server=" & Me.cboInstances2.Text & ";"
        connstrFVMS = connstrFVMS & "uid=" & Me.txtFVMSLoginID.Text & ";"
        connstrFVMS = connstrFVMS & "pwd=" & Me.txtFVMSLoginPass.Text & ";"
        connstrFVMS = connstrFVMS & "database=VisDB"

        ' Built the same way but for VisDB; the same string is also stored in Table39_42 below.
        My.Settings.FVMSConnStr = connstrFVMS

        My.Settings.FVMSEnable = chkFVMS.Checked
        My.Settings.AutoDeleteVisitorCard = chkAutoDeleteCard.Checked

        If chkAutoStart.Checked = True Then
            My.Settings.CCTVAutoStart = "True"
        Else
            My.Settings.CCTVAutoStart = "False"
        End If

        My.Settings.CCTVIP = txtCCTVIP.Text
        My.Settings.CCTVPortNo = txtCCTVPort.Text

        My.Settings.TALogEnable = chkLogTA.Checked
        ' A blank log path is saved as "C:\", but btnExport_Click builds its file path from the
        ' field text, not from this setting.
        If txtPathTALog.Text = "" Then
            My.Settings.TALogLocation = "C:\"
        Else
            My.Settings.TALogLocation = txtPathTALog.Text
        End If


        My.Settings.RestartEnable = chkRestartTS.Checked
        My.Settings.RestartHour = cboRestartHour.Text
        My.Settings.RestartMinute = cboRestartMinute.Text
        ' Stored as text; Preferences_Load puts it back into the numeric control.
        My.Settings.RestartDelay = CStr(Me.txtRestartDelay.Value)

        Dim str As String
        ' The SET list names 25 columns, each matched by one parameter added below. Columns not
        ' listed keep their values, and with no WHERE clause every row is updated.
        str = "UPDATE Table39 set "
        str = str & "Table39_09 = @Table39_09,"
        str = str & "Table39_10 = @Table39_10,"
        str = str & "Table39_11 = @Table39_11,"
        str = str & "Table39_12 = @Table39_12,"
        str = str & "Table39_13 = @Table39_13,"
        str = str & "Table39_14 = @Table39_14,"
        str = str & "Table39_15 = @Table39_15,"
        str = str & "Table39_16 = @Table39_16,"
        str = str & "Table39_17 = @Table39_17,"
        str = str & "Table39_18 = @Table39_18,"
        str = str & "Table39_19 = @Table39_19,"
        str = str & "Table39_20 = @Table39_20,"
        str = str & "Table39_21 = @Table39_21,"
        str = str & "Table39_22 = @Table39_22,"
        str = str & "Table39_23 = @Table39_23,"
        str = str & "Table39_24 = @Table39_24,"
        str = str & "Table39_25 = @Table39_25,"
        str = str & "Table39_26 = @Table39_26,"
        str = str & "Table39_27 = @Table39_27,"
        str = str & "Table39_28 = @Table39_28,"
        str = str & "Table39_29 = @Table39_29,"
        str = str & "Table39_31 = @Table39_31,"
        str = str & "Table39_36 = @Table39_36,"
        str = str & "Table39_41 = @Table39_41,"
        str = str & "Table39_42 = @Table39_42"

        Dim sqlconn As SqlConnection
        Dim objcmd As SqlCommand


        ' Open sits outside any Try, so an unreachable server raises out of the handler: the
        ' settings above are already changed in memory, but Save and Close below are never
        ' reached.
        sqlconn = New SqlConnection(My.Settings.ConnStr.ToString)
        sqlconn.Open()
        objcmd = New SqlCommand(str, sqlconn)
        objcmd.Parameters.AddWithValue("@Table39_09", strCCTVServer)
        ' Apostrophes are removed from each text value before it is stored, e.g. "O'Neil" becomes
        ' "ONeil", so Preferences_Load shows the stripped text afterwards.
        objcmd.Parameters.AddWithValue("@Table39_10", txtSMTPServer.Text.Replace("'", ""))
        objcmd.Parameters.AddWithValue("@Table39_11", IIf(chkSMTPAuthentication.Checked = True, "TRUE", "FALSE"))
        objcmd.Parameters.AddWithValue("@Table39_12", txtSmtpUserName.Text.Replace("'", ""))
        objcmd.Parameters.AddWithValue("@Table39_13", txtSmtpPass.Text.Replace("'", ""))
        objcmd.Parameters.AddWithValue("@Table39_14", IIf(chkSendEmail.Checked = True, "TRUE", "FALSE"))
        objcmd.Parameters.AddWithValue("@Table39_15", txtEmail1.Text.Replace("'", ""))
        objcmd.Parameters.AddWithValue("@Table39_16", txtEmail2.Text.Replace("'", ""))
        objcmd.Parameters.AddWithValue("@Table39_17", txtEmail3.Text.Replace("'", ""))
        objcmd.Parameters.AddWithValue("@Table39_18", txtEmail4.Text.Replace("'", ""))
        objcmd.Parameters.AddWithValue("@Table39_19", txtEmail5.Text.Replace("'", ""))
        objcmd.Parameters.AddWithValue("@Table39_20", txtSMSServiceCenter.Text.Replace("'", ""))
        objcmd.Parameters.AddWithValue("@Table39_21", txtSIMPhoneNo.Text.Replace("'", ""))
        objcmd.Parameters.AddWithValue("@Table39_22", txtSIMPinNo.Text.Replace("'", ""))
        ' Saved as text; Preferences_Load applies it again only if it reads as numeric.
        objcmd.Parameters.AddWithValue("@Table39_23", CStr(Me.cboComPort.Value))
        objcmd.Parameters.AddWithValue("@Table39_24", IIf(Me.chkSendSMS.Checked = True, "TRUE", "FALSE"))
        objcmd.Parameters.AddWithValue("@Table39_25", Me.txtPhone1.Text.Replace("'", ""))
        objcmd.Parameters.AddWithValue("@Table39_26", Me.txtPhone2.Text.Replace("'", ""))
        objcmd.Parameters.AddWithValue("@Table39_27", Me.txtPhone3.Text.Replace("'", ""))
        objcmd.Parameters.AddWithValue("@Table39_28", Me.txtPhone4.Text.Replace("'", ""))
        objcmd.Parameters.AddWithValue("@Table39_29", Me.txtPhone5.Text.Replace("'", ""))
        objcmd.Parameters.AddWithValue("@Table39_31", Me.txtSMTPPort.Text.Replace("'", ""))
        objcmd.Parameters.AddWithValue("@Table39_36", IIf(Me.chkSMTPSSL.Checked = True, "TRUE", "FALSE"))
        ' Table39_41 mirrors the FVMSEnable setting as TRUE or FALSE, and Table39_42 holds the
        ' same VisDB connection string saved to FVMSConnStr, password included.
        objcmd.Parameters.AddWithValue("@Table39_41", IIf(Me.chkFVMS.Checked = True, "TRUE", "FALSE"))
        objcmd.Parameters.AddWithValue("@Table39_42", connstrFVMS)
        objcmd.ExecuteNonQuery()
        sqlconn.Close()

        ' Set last, and then the single Save call persists every setting changed above; the form
        ' closes only after the save has happened.
        My.Settings.ChkSendDateTime = CStr(Me.txtDateTimeSync.Value)
        My.Settings.Save()
        Me.Close()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Runs the same three checks as btnSave_Click and then tests the connection without saving
        ' anything.
        If cboInstances.Text = "" Then
            MsgBox("Please enter the Door Access DB Server Name ! ", MsgBoxStyle.Critical, "System")
            cboInstances.Focus()
            Exit Sub
        End If
        If txtLoginID2.Text = "" Then
            MsgBox("Please enter the DB Login ID ! ", MsgBoxStyle.Critical, "System")
            txtLoginID2.Focus()
            Exit Sub
        End If
        If txtLoginPass2.Text = "" Then
            MsgBox("Please enter the DB Login Password ! ", MsgBoxStyle.Critical, "System")
            txtLoginPass2.Focus()
            Exit Sub
        End If

        TestConn2()
    End Sub

    ''' <summary>
    ''' Builds the same DataDB string as btnSave_Click from the current fields, so unsaved edits can
    ''' be tried. The button is disabled and a wait cursor is shown while Open blocks. Finally
    ''' disposes the connection whether or not it opened, and on failure the first tab is shown with
    ''' the server name selected.
    ''' </summary>
    Public Sub TestConn2()

        Dim constring As String
        Button1.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        constring = ""
        constring = "server=" & Me.cboInstances.Text & ";uid=" & Me.txtLoginID2.Text & ";pwd=" & Me.txtLoginPass2.Text & ";database=DataDB"

        Dim conn As New SqlConnection(constring)
        Try
            conn.Open()
            MsgBox("Connect Successfull ! ", MsgBoxStyle.Information, "System - Test Connection")
        Catch ex As Exception
            MsgBox("Connection fail ! Make sure you enter the correct setting ! ", MsgBoxStyle.Critical, "System - Test Connection")
            TabControl1.SelectedIndex = 0
            cboInstances.Focus()
            cboInstances.SelectAll()
        Finally
            conn.Close()
            conn.Dispose()
        End Try

        Me.Cursor = Cursors.Default
        Button1.Enabled = True

    End Sub

    ''' <summary>
    ''' Opens "COM" plus comNo (e.g. "3" gives COM3) at 115200 baud, 8 data bits, no parity, one
    ''' stop bit, with DTR and RTS raised, and writes GSM text-mode AT commands. Replies are never
    ''' read, so True only means every write finished without an exception. The port is opened and
    ''' closed on each call.
    ''' </summary>
    Public Function SendSMS(ByVal comNo As String, ByVal PinNo As String, ByVal ServiceCenter As String, ByVal MobileNo As String, ByVal content As String) As Boolean
        Try
            serialPort1 = New System.IO.Ports.SerialPort()
            serialPort1.PortName = "COM" & comNo
            serialPort1.BaudRate = 115200
            serialPort1.Parity = Parity.None
            serialPort1.DataBits = 8
            serialPort1.StopBits = StopBits.One
            serialPort1.Handshake = Handshake.None
            serialPort1.DtrEnable = True
            serialPort1.RtsEnable = True
            serialPort1.NewLine = vbCrLf

            serialPort1.Open()

            ' The PIN is sent only when it is not blank. WriteLine also appends NewLine (CR LF),
            ' so each command ends with two line breaks.
            If PinNo.ToString.Trim <> "" Then
                serialPort1.WriteLine("AT+CPIN=" & Chr(34) & PinNo & Chr(34) & Chr(13) & Chr(10))
            End If
            ' AT+CMGF=1 selects text mode, AT+CSCA sets the service centre number and AT+CMGS
            ' opens a message to MobileNo.
            serialPort1.WriteLine("AT+CMGF=1" & Chr(13) & Chr(10))
            serialPort1.WriteLine("AT+CSCA=" & Chr(34) & ServiceCenter & Chr(34) & Chr(13) & Chr(10))
            serialPort1.WriteLine("AT+CMGS=" & Chr(34) & MobileNo & Chr(34) & Chr(13) & Chr(10))
            ' Chr(26) (Ctrl-Z) ends the message body and tells the modem to submit it.
            serialPort1.WriteLine(content & Chr(13) & Chr(10) & Chr(26))
            serialPort1.Close()
            serialPort1 = Nothing
            Return True
        Catch ex As Exception
            serialPort1.Close()
            serialPort1 = Nothing
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Sends one fixed message to each phone field that is not blank, and waits 3000 ms after each
    ''' send on the UI thread, so five numbers take at least 15 seconds. SendSMS's result is
    ''' ignored, so "Message Sent !" appears even when a send returned False; the catch only sees
    ''' exceptions raised outside SendSMS.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Me.Cursor = Cursors.WaitCursor
        Try
            Dim msg As String
            msg = "SMS send from DAS System !"

            If Trim(txtPhone1.Text) <> "" Then
                SendSMS(Me.cboComPort.Value.ToString, txtSIMPinNo.Text, txtSMSServiceCenter.Text, txtPhone1.Text, msg)
                System.Threading.Thread.Sleep(3000)
            End If
            If Trim(txtPhone2.Text) <> "" Then
                SendSMS(Me.cboComPort.Value.ToString, txtSIMPinNo.Text, txtSMSServiceCenter.Text, txtPhone2.Text, msg)
                System.Threading.Thread.Sleep(3000)
            End If
            If Trim(txtPhone3.Text) <> "" Then
                SendSMS(Me.cboComPort.Value.ToString, txtSIMPinNo.Text, txtSMSServiceCenter.Text, txtPhone3.Text, msg)
                System.Threading.Thread.Sleep(3000)
            End If
            If Trim(txtPhone4.Text) <> "" Then
                SendSMS(Me.cboComPort.Value.ToString, txtSIMPinNo.Text, txtSMSServiceCenter.Text, txtPhone4.Text, msg)
                System.Threading.Thread.Sleep(3000)
            End If
            If Trim(txtPhone5.Text) <> "" Then
                SendSMS(Me.cboComPort.Value.ToString, txtSIMPinNo.Text, txtSMSServiceCenter.Text, txtPhone5.Text, msg)
                System.Threading.Thread.Sleep(3000)
            End If
            MsgBox("Message Sent ! ")
        Catch ex As Exception
            MsgBox("Connection fail ! Make sure you enter the correct config setting ! ", MsgBoxStyle.Critical, "System - Test Connection")
            TabControl1.SelectedIndex = 1
            cboInstances.Focus()
            cboInstances.SelectAll()
        End Try

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Sends one test mail with this form's SMTP fields to the filled-in recipients, sender and
    ''' login as the alerts of Form1.SendEmail have them.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Cursor = Cursors.WaitCursor
        Try
            Dim mail As New System.Net.Mail.MailMessage
            ' The SMTP user name is also the sender address, so it must parse as an e-mail address
            ' or MailAddress throws and the catch reports a failure.
            mail.From = New System.Net.Mail.MailAddress(txtSmtpUserName.Text)
            For Each txtEmail As TextBox In New TextBox() {txtEmail1, txtEmail2, txtEmail3, txtEmail4, txtEmail5}
                If Trim(txtEmail.Text) <> "" Then mail.To.Add(txtEmail.Text)
            Next
            mail.Subject = "Door Access System Email Notification"
            mail.Body = "Email send from DAS System !"

            ' Val reads only the leading digits of the port text, e.g. "587" gives 587 and "25abc"
            ' gives 25.
            Dim smtp As New System.Net.Mail.SmtpClient(txtSMTPServer.Text, CInt(Val(txtSMTPPort.Text)))
            smtp.Credentials = New System.Net.NetworkCredential(txtSmtpUserName.Text, txtSmtpPass.Text)
            smtp.EnableSsl = chkSMTPSSL.Checked
            smtp.Send(mail)
            MsgBox("Message Sent ! ")
        Catch ex As Exception
            MsgBox("Connection fail ! Make sure you enter the correct config setting ! ", MsgBoxStyle.Critical, "System - Test Connection")
            TabControl1.SelectedIndex = 0
            txtSMTPServer.Focus()
            txtSMTPServer.SelectAll()
        End Try

        Me.Cursor = Cursors.Default
    End Sub

    Private Sub txtFVMSLoginID_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFVMSLoginID.TextChanged

    End Sub

    ''' <summary>
    ''' Runs the same checks as Button1_Click, applied to the VisDB fields.
    ''' </summary>
    Private Sub btnTestFVMS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTestFVMS.Click

        If cboInstances2.Text = "" Then
            MsgBox("Please enter the Visitor Management System SQL Server Name ! ", MsgBoxStyle.Critical, "System")
            cboInstances2.Focus()
            Exit Sub
        End If
        If txtFVMSLoginID.Text = "" Then
            MsgBox("Please enter the FVMS DB Login ID ! ", MsgBoxStyle.Critical, "System")
            txtFVMSLoginID.Focus()
            Exit Sub
        End If
        If txtFVMSLoginPass.Text = "" Then
            MsgBox("Please enter the FVMS DB Login Password ! ", MsgBoxStyle.Critical, "System")
            txtFVMSLoginPass.Focus()
            Exit Sub
        End If

        TestConnFVMS()
    End Sub


    ''' <summary>
    ''' Mirrors TestConn2 for VisDB; on failure it switches to tab 3 and selects the FVMS server
    ''' name.
    ''' </summary>
    Public Sub TestConnFVMS()

        Dim constring As String
        btnTestFVMS.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        constring = ""
        constring = "server=" & Me.cboInstances2.Text & ";uid=" & Me.txtFVMSLoginID.Text & ";pwd=" & Me.txtFVMSLoginPass.Text & ";database=VisDB"

        Dim conn As New SqlConnection(constring)
        Try
            conn.Open()
            MsgBox("Connect Successfull ! ", MsgBoxStyle.Information, "System - Test Connection")
        Catch ex As Exception
            MsgBox("Connection fail ! Make sure you enter the correct setting ! ", MsgBoxStyle.Critical, "System - Test Connection")
            TabControl1.SelectedIndex = 3
            cboInstances2.Focus()
            cboInstances2.SelectAll()
        Finally
            conn.Close()
            conn.Dispose()
        End Try

        Me.Cursor = Cursors.Default
        btnTestFVMS.Enabled = True

    End Sub

    ''' <summary>
    ''' Saves the CCTV settings at once, apart from btnSave_Click, and then toggles the service
    ''' based on the button caption.
    ''' </summary>
    Private Sub btnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStart.Click


        If txtCCTVIP.Text = "" Then
            MsgBox("Please enter the NUUO Server IP ! ", MsgBoxStyle.Critical, "System")
            txtCCTVIP.Focus()
            Exit Sub
        End If
        If txtCCTVPort.Text = "" Then
            MsgBox("Please enter the NUUO Server IP Port No ! ", MsgBoxStyle.Critical, "System")
            txtCCTVPort.Focus()
            Exit Sub
        End If

        If chkAutoStart.Checked = True Then
            My.Settings.CCTVAutoStart = "True"
        Else
            My.Settings.CCTVAutoStart = "False"
        End If

        My.Settings.CCTVIP = txtCCTVIP.Text
        My.Settings.CCTVPortNo = txtCCTVPort.Text
        My.Settings.Save()

        ' The caption holds the state: it changes to "Stop Services" only when StartCCTVNuuo
        ' returns True. Any other caption means stop, so changing the caption text changes which
        ' branch runs.
        If Me.btnStart.Text = "Start Services" Then
            If mainForm.StartCCTVNuuo = True Then
                CCTVStatus = True
                Me.btnStart.Text = "Stop Services"
            Else
                CCTVStatus = False
                Me.btnStart.Text = "Start Services"
            End If
        Else
            mainForm.StopCCTVNuuo()
            CCTVStatus = False
            Me.btnStart.Text = "Start Services"
        End If



    End Sub


    Private Sub btnsync_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnsync.Click
        Try
            Dim Result As String
            ' Builds a comma-separated record from TextBox2, TextBox1, the current year, month,
            ' day, 24-hour hour, minute and second (each zero-padded by its format), and the fixed
            ' values around them. Any exception from SendData is shown as its message.
            Result = "00001" & "," & TextBox2.Text & "," & TextBox1.Text & "," & Format(Date.Now, "yyyy").ToString & "," & Format(Date.Now, "MM").ToString & "," & Format(Date.Now, "dd").ToString & "," & Format(Date.Now, "HH").ToString & "," & Format(Date.Now, "mm").ToString & "," & Format(Date.Now, "ss").ToString & "," & "0000000001" & "," & "C%" & "," & "Alarm Zone Activated"
            mainForm.SendData(Result)
            MsgBox("Send Success ! ")
        Catch ex As Exception
            MsgBox(ex.Message.ToString)
        End Try
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        With dlgFolder

            .Description = "Please select the target default folder where you want the data to be exported."

            ' The chosen folder only fills the field; it is saved as TALogLocation when
            ' btnSave_Click runs.
            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                txtPathTALog.Text = .SelectedPath
            End If
        End With
    End Sub

    Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click

        ' Only the date parts are compared, so equal days with different times pass.
        If Me.StartDate.Value.Date > Me.EndDate.Value.Date Then
            MsgBox("Invalid date . Date From are greater than Date To !", MsgBoxStyle.Information, "System")
            Exit Sub
        End If

        btnExport.Enabled = False
        Me.Cursor = Cursors.WaitCursor

        Dim SQLSTR2 As String = ""
        Dim sqlconn2 As SqlConnection
        Dim ds As DataSet
        Dim da As SqlDataAdapter

        Dim strFileDes As String

        ' The file is named after today's date (yyyyMMdd), not the chosen range, and it is deleted
        ' below before writing, so a second export on the same day replaces the first.
        strFileDes = txtPathTALog.Text & "\" & Format(Date.Today, "yyyyMMdd").ToString & ".txt"
        Dim lin As String


        Dim dtStart As String
        Dim dtEnd As String

        ' In .NET custom formats "/" is the current culture's date separator. These strings are
        ' compared as text with TrDate in the WHERE clause, so the range matches by date only when
        ' TrDate uses the same layout.
        dtStart = Format(Me.StartDate.Value, "yyyy/MM/dd")
        dtEnd = Format(Me.EndDate.Value, "yyyy/MM/dd")

        SQLSTR2 = "SELECT ID ,TrDate, TrTime,TrDate+' '+TrTime as TrDateTime, tblTransaction.CardNo, UnitNo, [Transaction], " & _
        "TrCode, TrController, TrName, CardDB.Region, IsAlarm, " & _
        "IsAcknowledged, Type, TrCamTag, TransacReason,TrCurrentPtr, TrFilename, TrPlateNo FROM tblTransaction Left Join CardDB ON tblTransaction.CardNo = CardDB.CardNo "
        SQLSTR2 = SQLSTR2 & " Where TrDate >= '" & dtStart & "' AND TrDate <= '" & dtEnd & "'"
        SQLSTR2 = SQLSTR2 & " AND TrCode In ('C0','CI','CO','C1') ORDER BY TrDateTime"


        sqlconn2 = New SqlConnection(My.Settings.ConnStr.ToString)
        Try
            sqlconn2.Open()
            da = New SqlDataAdapter(SQLSTR2, sqlconn2)
            ds = New DataSet
            da.Fill(ds, "RTransaction")
            sqlconn2.Close()

            Dim rowIndex As Integer
            Dim InOut As String
            Dim exportedCount As Integer
            rowIndex = 0
            exportedCount = 0

            ' Deleting first means an empty result leaves no file at all, and the message reports
            ' 0 records.
            If File.Exists(strFileDes) Then
                File.Delete(strFileDes)
            End If

            For rowIndex = 0 To ds.Tables("RTransaction").Rows.Count - 1 Step 1
                InOut = ""
                ' Only TrCode C0 is written as "I"; the other selected codes CI, CO and C1 are all
                ' written as "O".
                If ds.Tables(0).Rows(rowIndex)("TrCode").ToString = "C0" Then
                    InOut = "I"
                Else
                    InOut = "O"
                End If
                ' Output line: UnitNo,I/O,TrDate,TrTime,CardNo,Region. Region comes from a left
                ' join, so a card missing from CardDB ends the line with an empty field, e.g.
                ' "1,I,<date>,<time>,1234,".
                lin = ds.Tables(0).Rows(rowIndex)("UnitNo").ToString & ","
                lin = lin & InOut & ","
                lin = lin & ds.Tables(0).Rows(rowIndex)("TrDate").ToString & ","
                lin = lin & ds.Tables(0).Rows(rowIndex)("TrTime").ToString & ","
                lin = lin & ds.Tables(0).Rows(rowIndex)("CardNo").ToString & ","
                lin = lin & ds.Tables(0).Rows(rowIndex)("Region").ToString & ""
                ' The file is opened in append mode and closed again for each row, so lines
                ' already written stay on disk if a later row fails.
                Dim fs = New FileStream(strFileDes, FileMode.Append, FileAccess.Write)
                Dim sw As New StreamWriter(fs)
                Try
                    sw.WriteLine(lin)
                    sw.Flush()
                    sw.Close()

                Catch ex As Exception
                    If MsgBox("Error occur during export the data ! " & Chr(13) & "Click Ok to quit." & Chr(13) & ex.Message.ToString, MsgBoxStyle.OkCancel, "System") = MsgBoxResult.Ok Then
                        Me.Close()
                    End If
                End Try

                exportedCount = exportedCount + 1
            Next

            MsgBox(exportedCount & " record successfull exported to text file." & Chr(13) & strFileDes)

        Catch ex As Exception
            MsgBox(ex.Message.ToString())
        Finally
            ' Runs on every path; closing a connection that is already closed has no effect.
            sqlconn2.Close()
        End Try
        ' Re-enables the button and restores the cursor after both success and failure, since the
        ' catch above does not exit.
        btnExport.Enabled = True
        Me.Cursor = Cursors.Default

    End Sub
End Class
