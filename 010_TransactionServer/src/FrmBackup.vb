' Manages backups of the DataDB database through SQLDMO, plus the form where the backup's
' connection and schedule settings are edited and saved. Load fills the controls from My.Settings,
' and the Save button writes them back before closing. The backup button hands the target folder
' to a BackgroundWorker, which connects with the saved DAS settings and runs the backup. SQLDMO
' progress events reach the worker thread and are marshalled back to the form to drive the
' progress bar. The test button opens a plain SqlConnection built from the text boxes, without
' saving anything.
Imports SQLDMO
Imports System.IO
Imports System.Data.SqlClient
Public Class FrmBackup
    Dim oSQLServer As New SQLServer
    ''' <summary>
    ''' Declared WithEvents so the PercentComplete handler below receives progress while SQLBackup
    ''' runs.
    ''' </summary>
    Dim WithEvents oBackup As New Backup
    Dim WithEvents oRestore As New Restore

    Const _INSTANCE As String = ".\SQLEXPRESS"
    Const _USER As String = "sa"
    Const _PWD As String = "1234"
    Const _BACKUPFILE As String = "c:\DataDB.bak"
    ''' <summary>
    ''' Only this constant is read by the backup; the server, login and file come from My.Settings.
    ''' </summary>
    Const _DATABASE As String = "DataDB"

    ''' <summary>
    ''' Matches the PercentComplete signature so the handler can pass itself to Me.Invoke and run
    ''' again on the UI thread.
    ''' </summary>
    Private Delegate Sub PercentCompleteHandler(ByVal Message As String, ByVal Percent As Integer)

    Private Sub FrmBackup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Integer

        cboMinute.Items.Clear()
        For i = 0 To 59
            ' Two-digit text, so 5 becomes "05" and matches BackupMinute values saved from this
            ' same combo.
            cboMinute.Items.Add(Format(i, "00"))
        Next
        cboMinute.SelectedIndex = 0

        ' The boxes show the DAS settings, which Save writes and the backup uses.
        Me.txtInstance2.Text = My.Settings.DASInstance
        Me.txtLoginID2.Text = My.Settings.DASUser
        Me.txtLoginPass2.Text = My.Settings.DASPass

        txtLocation.Text = My.Settings.BackupLocation
        txtFileName.Text = My.Settings.BackupFileName
        chkScheduleBackup.Checked = My.Settings.ScheduleBackup

        cboHour.Text = My.Settings.BackupHour
        cboMinute.Text = My.Settings.BackupMinute

        ' UCase lets a stored "weekly" still match; an unknown or empty value leaves every radio
        ' button as the designer set it.
        Select Case UCase(My.Settings.BackupType)
            Case "DAILY"
                RadioButton1.Checked = True
            Case "WEEKLY"
                RadioButton2.Checked = True
            Case "MONTHLY"
                RadioButton3.Checked = True
        End Select

        cboDay.Text = My.Settings.BackupDay
        chkDay1.Checked = My.Settings.W1
        chkDay2.Checked = My.Settings.W2
        chkDay3.Checked = My.Settings.W3
        chkDay4.Checked = My.Settings.W4
        chkDay5.Checked = My.Settings.W5
        chkDay6.Checked = My.Settings.W6
        chkDay7.Checked = My.Settings.W7

        chkMonth1.Checked = My.Settings.Y1
        chkMonth2.Checked = My.Settings.Y2
        chkMonth3.Checked = My.Settings.Y3
        chkMonth4.Checked = My.Settings.Y4
        chkMonth5.Checked = My.Settings.Y5
        chkMonth6.Checked = My.Settings.Y6
        chkMonth7.Checked = My.Settings.Y7
        chkMonth8.Checked = My.Settings.Y8
        chkMonth9.Checked = My.Settings.Y9
        chkMonth10.Checked = My.Settings.Y10
        chkMonth11.Checked = My.Settings.Y11
        chkMonth12.Checked = My.Settings.Y12
    End Sub

    ''' <summary>
    ''' One handler for all three radio buttons: Daily hides both panels, and Weekly or Monthly
    ''' shows only its own panel and raises it above the other.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged, RadioButton3.CheckedChanged, RadioButton2.CheckedChanged
        If RadioButton1.Checked = True Then
            PanelWeekly.Visible = False
            PanelMonthly.Visible = False
        ElseIf RadioButton2.Checked = True Then
            PanelWeekly.Visible = True
            PanelMonthly.Visible = False

            PanelWeekly.BringToFront()
        ElseIf RadioButton3.Checked = True Then
            PanelWeekly.Visible = False
            PanelMonthly.Visible = True

            PanelMonthly.BringToFront()
        End If

    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Me.Close()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        With dlgFolder
            .Description = "Please select the target folder where you want the backup file to be stored."
            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                txtLocation.Text = .SelectedPath
            End If
        End With
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Guards against a second backup starting while one is already running on the worker.
        If BackgroundWorker1.IsBusy Then Exit Sub
        Me.Cursor = Cursors.WaitCursor
        PB1.Visible = True
        ' The folder text is read here on the UI thread and passed as the argument, so DoWork
        ' never touches the text box.
        BackgroundWorker1.RunWorkerAsync(txtLocation.Text)
    End Sub

    Private Sub BackgroundWorker1_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        Application.DoEvents()
        Dim _location As String = CStr(e.Argument)
        Try
            ' CreateDirectory also builds any missing parent folders.
            If Not Directory.Exists(_location) Then
                Directory.CreateDirectory(_location)
            End If

            ' Uses the saved DAS settings, not the text boxes, so edits made on this form count
            ' only after Save.
            oSQLServer.Connect(My.Settings.DASInstance, My.Settings.DASUser, My.Settings.DASPass)

            With oBackup
                ' The folder comes from the argument but the file name from saved settings, so
                ' "D:\Backups" and "DataDB.bak" give "D:\Backups\DataDB.bak" even if txtFileName
                ' was edited but not saved.
                .Files = _location & "\" & My.Settings.BackupFileName
                .Database = _DATABASE
                ' Initialize = True makes SQLDMO overwrite the backup sets already in the file
                ' instead of appending a new one.
                .Initialize = True
                .BackupSetDescription = "System Backup " & Format(Now, "dd-MM-yyyy HH:mm:ss").ToString

                Application.DoEvents()
                ' Blocks the worker until the backup ends, raising PercentComplete on this thread
                ' along the way.
                .SQLBackup(oSQLServer)

            End With

            oSQLServer.DisConnect()

            ' The outcome travels as a string in e.Result: the success text, or the exception
            ' message from the Catch below.
            e.Result = "Backup Completed Sucessfully"
        Catch ex As Exception
            oSQLServer.DisConnect()
            e.Result = ex.Message.ToString
        End Try
    End Sub

    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        Me.Cursor = Cursors.Default
        PB1.Visible = False
        ' Exceptions are caught inside DoWork and turned into a result string, so failures are
        ' also shown through this message box.
        If e.Error Is Nothing Then
            MessageBox.Show(CStr(e.Result), "Message", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    Private Sub oBackup_PercentComplete1(ByVal Message As String, ByVal Percent As Integer) Handles oBackup.PercentComplete
        ' The event comes from the worker thread, so the call is re-invoked on the UI thread
        ' before PB1 is touched.
        If Me.InvokeRequired Then
            Me.Invoke(New PercentCompleteHandler(AddressOf oBackup_PercentComplete1), Message, Percent)
            Exit Sub
        End If
        With PB1
            ' At 100 the bar is reset and hidden; any other value, such as 40, sets the bar to 40.
            If Percent = 100 Then
                .Value = 0
                .Visible = False
            Else
                .Value = Percent
            End If

        End With
    End Sub

    ''' <summary>
    ''' Checks that all three boxes are filled before testing the connection; the first empty box
    ''' gets focus.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        If txtInstance2.Text = "" Then
            MsgBox("Please enter the Door Access DB Server Name ! ", MsgBoxStyle.Critical, "System")
            txtInstance2.Focus()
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
    ''' Builds the connection string straight from the boxes, so settings can be tried before they
    ''' are saved.
    ''' </summary>
    Public Sub TestConn2()
        Button1.Enabled = False
        Me.Cursor = Cursors.WaitCursor

        Dim ConnString As String = ""
        Dim Conn As SqlConnection


        ' The database is always DataDB, whatever instance is typed, so the test fails if that
        ' database is missing.
        ConnString = "server=" & txtInstance2.Text & ";uid=" & txtLoginID2.Text & _
            ";pwd=" & txtLoginPass2.Text & ";database=DataDB"

        Conn = New SqlConnection(ConnString)
        Try
            Conn.Open()
            MsgBox("Connect Successfull ! ", MsgBoxStyle.Information, "System - Test Connection")
        Catch ex As Exception
            MsgBox("Connection fail ! Make sure you enter the correct config setting ! ", MsgBoxStyle.Critical, "System - Test Connection")
            txtInstance2.Focus()
            txtInstance2.SelectAll()

        Finally
            ' Runs whether or not Open succeeded, releasing the connection in both cases.
            Conn.Close()
            Conn.Dispose()
        End Try

        Me.Cursor = Cursors.Default
        Button1.Enabled = True
    End Sub

    ''' <summary>
    ''' Runs the same checks as the test button, then copies every control into My.Settings.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If txtInstance2.Text = "" Then
            MsgBox("Please enter the Falco DB Server Name ! ", MsgBoxStyle.Critical, "System")
            txtInstance2.Focus()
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

        ' The instance, login and password go to the DAS settings, which the backup uses and Load
        ' reads the boxes from. ConnStr is not written here.
        My.Settings.DASInstance = txtInstance2.Text
        My.Settings.DASUser = txtLoginID2.Text
        My.Settings.DASPass = txtLoginPass2.Text

        My.Settings.BackupLocation = txtLocation.Text
        My.Settings.BackupFileName = txtFileName.Text
        My.Settings.ScheduleBackup = chkScheduleBackup.Checked

        My.Settings.BackupHour = cboHour.Text
        My.Settings.BackupMinute = cboMinute.Text

        ' If no radio button is checked, BackupType keeps its earlier value.
        If RadioButton1.Checked = True Then
            My.Settings.BackupType = "DAILY"
        ElseIf RadioButton2.Checked = True Then
            My.Settings.BackupType = "WEEKLY"
        ElseIf RadioButton3.Checked = True Then
            My.Settings.BackupType = "MONTHLY"
        End If

        My.Settings.BackupDay = cboDay.Text
        My.Settings.W1 = chkDay1.Checked
        My.Settings.W2 = chkDay2.Checked
        My.Settings.W3 = chkDay3.Checked
        My.Settings.W4 = chkDay4.Checked
        My.Settings.W5 = chkDay5.Checked
        My.Settings.W6 = chkDay6.Checked
        My.Settings.W7 = chkDay7.Checked

        My.Settings.Y1 = chkMonth1.Checked
        My.Settings.Y2 = chkMonth2.Checked
        My.Settings.Y3 = chkMonth3.Checked
        My.Settings.Y4 = chkMonth4.Checked
        My.Settings.Y5 = chkMonth5.Checked
        My.Settings.Y6 = chkMonth6.Checked
        My.Settings.Y7 = chkMonth7.Checked
        My.Settings.Y8 = chkMonth8.Checked
        My.Settings.Y9 = chkMonth9.Checked
        My.Settings.Y10 = chkMonth10.Checked
        My.Settings.Y11 = chkMonth11.Checked
        My.Settings.Y12 = chkMonth12.Checked

        ' Without Save the values last only for this run and Load would show the old settings next
        ' time.
        My.Settings.Save()
        Me.Close()
    End Sub
End Class
