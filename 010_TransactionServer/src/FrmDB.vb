' Provides a database maintenance window for SQL Server. It shows the server name, version and
' file sizes; runs full backups and restores on background threads behind a ProgressForm; shrinks
' the transaction log; and deletes transactions in a date range after a password check. Saved
' schedule, FTP and clean-up options move from My.Settings into the controls in LoadConfig and
' back in Button5_Click. The backup, restore and delete thread bodies read the form's text boxes
' and date pickers when they run, and they share the thWF field with the click handlers that start
' them.
Imports System.Data.SqlClient
Imports System.Threading
Imports System.IO
Imports System.Net

Public Class FrmDB
    Public File = System.AppDomain.CurrentDomain.BaseDirectory + "Setting.ini"
    Public Section As Object = "Settings"
    Public ConnStr As String
    ''' <summary>
    ''' FrmDB_Load replaces this with "DataDB" before any button can be clicked, so backup file
    ''' names, the BACKUP and RESTORE parameters and the log shrink all use "DataDB".
    ''' </summary>
    Public DB_Name As String = "DataDBEnt"
    ''' <summary>
    ''' Button6_Click reads this after the FrmVerifyPass dialog closes. Nothing in this class sets
    ''' it to True, so the manual delete runs only when the verify form, which is handed this form
    ''' through SetParent, sets it.
    ''' </summary>
    Public aLogin As Boolean = False
    ''' <summary>
    ''' Written into the audit trail entry for a manual delete.
    ''' </summary>
    Public aLoginUserID As String
    ''' <summary>
    ''' The restore and delete handlers store their ProgressForm here so the worker thread can
    ''' update or close it. btnBackupNow_Click declares a local of the same name, so a backup leaves
    ''' this field unchanged.
    ''' </summary>
    Public thWF As ProgressForm
    ''' <summary>
    ''' One handler serves all three schedule boxes and runs on every check and uncheck. Each
    ''' checked box applies its own panel state, and a later branch overrides an earlier one. Daily
    ''' disables both panels; weekly enables both and shows the weekly panel; monthly enables only
    ''' the monthly panel and shows it.
    ''' </summary>
    Private Sub BackupType_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDaily.CheckedChanged, chkWeekly.CheckedChanged, chkMonthly.CheckedChanged
        If chkDaily.Checked = True Then
            PanelWeekly.Enabled = False
            PanelMonthly.Enabled = False
            PanelWeekly.BringToFront()
        End If
        If chkWeekly.Checked = True Then
            PanelWeekly.Enabled = True
            PanelMonthly.Enabled = True
            PanelWeekly.BringToFront()
        End If
        If chkMonthly.Checked = True Then
            PanelWeekly.Enabled = False
            PanelMonthly.Enabled = True
            PanelMonthly.BringToFront()
        End If

    End Sub

    Private Sub btnTestRemoteServer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTestRemoteServer.Click
        ' ListDirectory succeeds only if the login works and the path can be listed. Every
        ' failure, an address that is not an ftp:// URI included, gets the same message.
        Try
            Dim request = DirectCast(FtpWebRequest.Create(txtFtpServer.Text), FtpWebRequest)
            request.Credentials = New NetworkCredential(txtFTPLoginID.Text, txtFTPLoginPass.Text)
            request.Method = WebRequestMethods.Ftp.ListDirectory

            ' The listing is never read. Getting a response at all is the test, and Using closes
            ' it straight away.
            Using resp As FtpWebResponse = CType(request.GetResponse(), FtpWebResponse)
                MsgBox("FTP Server connect success !", vbInformation, "System")

            End Using
        Catch ex As Exception
            MsgBox("FTP Server doesn't exist or communicate fail !", vbExclamation, "System")
        End Try
    End Sub

    Private Sub FrmDB_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Lets the worker threads started by the backup, restore and delete buttons read and set
        ' control properties. Without it, the cross-thread check raises InvalidOperationException
        ' when run under the debugger.
        CheckForIllegalCrossThreadCalls = False
        Dim toolTip1 As New ToolTip()

        ' Set up the ToolTip text for the Object.
        toolTip1.SetToolTip(btnBrowseDir, "Browse the directory to save the backup file.")
        toolTip1.SetToolTip(btnBackupNow, "Backup the database now")
        toolTip1.SetToolTip(chkDaily, "Use this option if you wish to backup the database on daily basis")
        toolTip1.SetToolTip(chkWeekly, "Use this option if you wish to backup the database on weekly basis")
        toolTip1.SetToolTip(chkMonthly, "Use this option if you wish to backup the database on monthly basis, once in a month")
        toolTip1.SetToolTip(btnBrowseFile, "Select the backup file you want to perform restore ")
        toolTip1.SetToolTip(btnRestoreNow, "Restore the database now")
        ' Cached copy of the connection string. Only thDeleteTransaction uses it; the other
        ' methods read My.Settings.ConnStr directly.
        ConnStr = My.Settings.ConnStr.ToString
        DB_Name = "DataDB"
        cboMinute.Items.Clear()

        ' Format(i, "00") pads to two digits, for example 5 becomes "05", so saved minutes such as
        ' "05" match an entry in the list.
        For i As Integer = 0 To 59
            cboMinute.Items.Add(Format(i, "00"))
        Next

        ' LoadConfig runs after ShowRecord. Setting the radio buttons there fires
        ' BackupType_CheckedChanged, so the panels follow the saved backup type.
        ShowRecord()
        LoadConfig()

    End Sub
    ''' <summary>
    ''' Copies every saved option into its control. Boolean settings go straight to Checked, and the
    ''' day-count strings go through Val, which yields 0 for an empty string and 30 for "30abc".
    ''' </summary>
    Public Sub LoadConfig()

        txtLocation.Text = My.Settings.BackupLocation


        chkScheduleBackup.Checked = My.Settings.ScheduleBackup

        ' UCase makes the match case-insensitive. An empty or unknown value checks no box, so the
        ' panels keep their designer state.
        Select Case UCase(My.Settings.BackupType)
            Case "DAILY" : chkDaily.Checked = True
            Case "WEEKLY" : chkWeekly.Checked = True
            Case "MONTHLY" : chkMonthly.Checked = True
        End Select

        ' Text is set directly, so a saved hour or minute is shown even if it is not one of the
        ' list items.
        cboHour.Text = My.Settings.BackupHour
        cboMinute.Text = My.Settings.BackupMinute
        cboDay.Text = My.Settings.BackupDay

        chkMonday.Checked = My.Settings.BackupMonday
        chkTueday.Checked = My.Settings.BackupTuesday
        chkWednesday.Checked = My.Settings.BackupWednesday
        chkThrusday.Checked = My.Settings.BackupThursday
        chkFriday.Checked = My.Settings.BackupFriday
        chkSaturday.Checked = My.Settings.BackupSaturday
        chkSunday.Checked = My.Settings.BackupSunday

        chkMonth1.Checked = My.Settings.Backup1
        chkMonth2.Checked = My.Settings.Backup2
        chkMonth3.Checked = My.Settings.Backup3
        chkMonth4.Checked = My.Settings.Backup4
        chkMonth5.Checked = My.Settings.Backup5
        chkMonth6.Checked = My.Settings.Backup6
        chkMonth7.Checked = My.Settings.Backup7
        chkMonth8.Checked = My.Settings.Backup8
        chkMonth9.Checked = My.Settings.Backup9
        chkMonth10.Checked = My.Settings.Backup10
        chkMonth11.Checked = My.Settings.Backup11
        chkMonth12.Checked = My.Settings.Backup12

        chkEnableFTP.Checked = My.Settings.BackupEnableFTP
        txtFtpServer.Text = My.Settings.BackupFTPServer
        txtFTPLoginID.Text = My.Settings.BackupFTPLoginID
        txtFTPLoginPass.Text = My.Settings.BackupFTPLoginPass

        chkEventGeneralClear.Checked = My.Settings.EventGeneralClear
        chkEventEntryExitClear.Checked = My.Settings.EventEntryExitClear
        chkAuditTrialClear.Checked = My.Settings.AuditTrialClear
        chkReduceLog.Checked = My.Settings.ReduceLog

        txtEventGeneralClear.Value = Val(My.Settings.EventGeneralClearDay)
        txtEventEntryExitClear.Value = Val(My.Settings.EventEntryExitClearDay)
        txtAuditTrialClear.Value = Val(My.Settings.AuditTrialClearDay)
        txtReduceLog.Value = Val(My.Settings.ReduceLogDay)
    End Sub

    ''' <summary>
    ''' Runs two queries, one after another, on a single connection. Each reader is closed before
    ''' the next command executes, because a connection without multiple active result sets allows
    ''' only one open reader. Any exception goes to SystemLog, and the labels keep whatever text
    ''' they had before.
    ''' </summary>
    Public Sub ShowRecord()
        Try
            Dim FreeDriveSpaceDisplay As String
            Dim database_size As String
            Dim Cnn As New SqlConnection(My.Settings.ConnStr.ToString)
            Cnn.Open()
            ' Stays "-1" if the version query returns no row.
            database_size = "-1"
            ' Reads the server name, the @@VERSION text before its first dash, and a size cap: 10
            ' or 4 GB when the engine edition is 4, picked by version text, otherwise -1.
            ' SUBSTRING starting at 0 returns one character fewer than the length, so with the
            ' dash at position 27 the length of 26 yields characters 1 to 25 and drops the space
            ' before the dash.
            Dim sSQL As String = "SELECT d.server_name, d.sversion_name, d.edition, max_db_size_in_gb = CASE WHEN engine_edition = 4   THEN     CASE       WHEN d.sversion_name LIKE '%2012%' THEN 10       WHEN d.sversion_name LIKE '%2008 R2%' THEN 10       WHEN d.sversion_name LIKE '%2008%' THEN 4       WHEN d.sversion_name LIKE '%2005%' THEN 4  End      ELSE -1  End  FROM ( SELECT sversion_name = SUBSTRING(v.ver, 0, CHARINDEX('-', v.ver) - 1), engine_edition = SERVERPROPERTY('EngineEdition') , edition = SERVERPROPERTY('Edition') , server_name = SERVERPROPERTY('ServerName') FROM (SELECT ver = @@VERSION) v ) d "
            Dim cmd As New SqlCommand(sSQL, Cnn)
            Dim reader As SqlDataReader = cmd.ExecuteReader
            If reader.Read Then
                lblSqlServer.Text = reader.Item("server_name")
                lblSqlserverver.Text = "(" & reader.Item("sversion_name") & ")"

                ' Builds text such as "10 GB", or "-1 GB" when there is no cap.
                database_size = reader.Item("max_db_size_in_gb") & " GB"
                ' With no cap, the free space on C: in megabytes is used instead. Otherwise the
                ' cap is turned into megabytes at 1000 per gigabyte, so 10 becomes 10000.
                If reader.Item("max_db_size_in_gb").ToString = "-1" Then
                    Dim sDrive As System.IO.DriveInfo
                    sDrive = My.Computer.FileSystem.GetDriveInfo("C:\")
                    FreeDriveSpaceDisplay = BytesToMegabytes(sDrive.TotalFreeSpace)
                Else
                    FreeDriveSpaceDisplay = Val(reader.Item("max_db_size_in_gb")) * 1000
                End If


            End If
            reader.Close()
            ' The size column counts 8 KB pages, and size*8/1024 is integer division, giving whole
            ' megabytes. For example, 1280 pages gives 10 MB, while 100 pages gives 800/1024 = 0
            ' MB.
            cmd = New SqlCommand("SELECT file_id, name, type_desc, physical_name, size, max_size,CONVERT(VARCHAR,size*8/1024)+' MB' AS SizeInMB FROM sys.database_files", Cnn)
            reader = cmd.ExecuteReader

            Dim totalsize As String

            While reader.Read
                ' If a database has several data or log files, the last row of each type read sets
                ' the label.
                Select Case reader.Item("type_desc")
                    Case "ROWS"
                        lblDBSize.Text = reader.Item("SizeInMB") & " / " & database_size
                        totalsize = reader.Item("SizeInMB").ToString.Replace(" MB", "")
                    Case "LOG"
                        lblDBLogZie.Text = reader.Item("SizeInMB")
                End Select

            End While
            reader.Close()
            Cnn.Close()


        Catch ex As Exception

            SystemLog("Error Show DB Maintenance: " & ex.Message.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Divides by 1024 twice, rounds to two decimals through Format and parses the text back with
    ''' CDbl. For example, 5368709120 bytes gives 5120, formatted as "5,120.00" and read back as
    ''' 5120.0.
    ''' </summary>
    Public Function BytesToMegabytes(ByVal Bytes As Double) As Double
        Return CDbl(Format(Bytes / 1024 / 1024, "###,###,##0.00"))
    End Function


    Private Sub btnBackupNow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBackupNow.Click
        ' This local hides the thWF field, and thBackUpDB never closes this form.
        Dim thWF As ProgressForm = Nothing
        If MsgBox("Are you sure to backup the database now ? ", vbYesNo, "Backup") = vbYes Then


            If Directory.Exists(txtLocation.Text) = True Then
                ' The name holds only the date, so a second backup on the same day targets the
                ' same file. BACKUP without INIT appends another backup set to that file.
                Dim DBFile As String = txtLocation.Text & "\" & DB_Name & "_full_" & Date.Now.ToString("yyyyMMdd") & ".Bak"
                Try
                    thWF = New ProgressForm
                    thWF.TimerAuto.Enabled = False
                    thWF.Label1.Text = "Backup Database"
                    thWF.TimerBackupProgress.Enabled = True
                    thWF.ProgressBar1.Value = 5
                    thWF.Show()
                    thWF.Refresh()

                    ' The handler returns as soon as the thread starts. IsBackground lets the
                    ' application exit without waiting for the backup to finish.
                    Dim th As New System.Threading.Thread(AddressOf thBackUpDB)
                    th.IsBackground = True
                    th.Start()

                Catch ex As Exception
                    If Not thWF Is Nothing Then thWF.Close()
                    MsgBox(ex.Message.ToString)
                Finally

                End Try

            Else
                MsgBox("Directory not found ! ", MsgBoxStyle.Information, "Backup")
            End If

        End If


    End Sub
    ''' <summary>
    ''' Runs on the worker thread and reads txtLocation.Text when it starts, not when the button was
    ''' clicked. Errors appear in a message box raised from this thread.
    ''' </summary>
    Public Sub thBackUpDB()
        Dim cn As New SqlClient.SqlConnection(My.Settings.ConnStr.ToString)
        Try
            cn.Open()
            Dim DBFile As String = txtLocation.Text & "\" & DB_Name & "_full_" & Date.Now.ToString("yyyyMMdd") & ".Bak"

            Dim CMD As New SqlCommand("BACKUP DATABASE @db TO DISK = @fn;", cn)
            ' A timeout of 0 lets a long backup run with no time limit.
            CMD.CommandTimeout = 0
            ' BACKUP DATABASE accepts variables for both the database name and the disk path, so
            ' neither value is pasted into the SQL text.
            CMD.Parameters.AddWithValue("@db", DB_Name)
            CMD.Parameters.AddWithValue("@fn", DBFile)
            CMD.ExecuteNonQuery()
            Application.DoEvents()
        Catch ex As Exception
            MsgBox(ex.Message.ToString)
        Finally
            cn.Close()
        End Try
    End Sub


    Private Sub btnBrowseDir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowseDir.Click
        If FolderBrowserDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            txtLocation.Text = FolderBrowserDialog1.SelectedPath
        End If
    End Sub


    ''' <summary>
    ''' Only copies the chosen path. The restore button checks later that the file exists.
    ''' </summary>
    Private Sub btnBrowseFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowseFile.Click
        If dlgFolder.ShowDialog() = Windows.Forms.DialogResult.OK Then

            Try
                txtLocationRestore.Text = dlgFolder.FileName
            Catch fileException As Exception
                MessageBox.Show("Cannot read file from disk. Original error: " + fileException.Message)

            Finally

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Confirms the restore, checks that the file exists, writes the audit entry and starts
    ''' thRestoreDB. The audit entry is written before the thread starts, so it is recorded even if
    ''' the restore later fails. Any exception while starting is discarded.
    ''' </summary>
    Private Sub btnRestoreNow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRestoreNow.Click
        If MsgBox("Are you sure to restore the database now ? ", vbYesNo, "Restore") = vbYes Then
            If System.IO.File.Exists(txtLocationRestore.Text) Then
                Try
                    AuditTrial(My.Computer.Name, "User", "Database Maintenance", "Restore Database", "Perform Database Restore")
                    Dim thWF As New ProgressForm
                    thWF.TimerAuto.Enabled = False
                    thWF.Label1.Text = "Restore Database"
                    thWF.TimerRestoreProgress.Enabled = True
                    thWF.ProgressBar1.Value = 5
                    thWF.Show()
                    thWF.Refresh()
                    ' Stored in the field so thRestoreDB can close the form if the restore fails.
                    Me.thWF = thWF
                    Dim thRestore As New System.Threading.Thread(AddressOf thRestoreDB)
                    thRestore.IsBackground = True
                    thRestore.Start()


                Catch fileException As Exception

                Finally

                End Try

            Else
                MsgBox("File not found ! ", MsgBoxStyle.Information, "Restore")
            End If

        End If
    End Sub
    Public Sub thRestoreDB()
        ' Read when the thread starts, so an edit made after clicking still applies.
        Dim DBFile As String = txtLocationRestore.Text
        Dim cn As New SqlClient.SqlConnection(My.Settings.ConnStr.ToString)
        Try
            cn.Open()


            ' Restore order: take the database offline, restore it, then bring it back online.
            ' "use master" moves this connection off the target database, and ROLLBACK IMMEDIATE
            ' ends other sessions' open transactions so the restore can get exclusive access. If
            ' any step throws, the catch skips the later steps and brings the database back online.
            Dim CMD As New SqlCommand("use master ; alter database DataDB set offline with rollback immediate;", cn)
            CMD.ExecuteNonQuery()

            ' The connection is still in master from the previous statement. REPLACE overwrites
            ' the existing database from the file, and RECOVERY leaves it ready for use once it is
            ' online again.
            Dim CMD2 As New SqlCommand("RESTORE DATABASE @db FROM DISK = @fn WITH REPLACE, RECOVERY", cn)
            CMD2.CommandTimeout = 0
            CMD2.Parameters.AddWithValue("@db", DB_Name)
            CMD2.Parameters.AddWithValue("@fn", DBFile)
            CMD2.ExecuteNonQuery()


            Dim CMD3 As New SqlCommand("use master ; alter database DataDB set online with rollback immediate;", cn)
            CMD3.ExecuteNonQuery()

        Catch ex As Exception
            ' Errors from this recovery attempt are ignored, so the message box shows the original
            ' error.
            Try
                Dim CMD4 As New SqlCommand("use master ; alter database DataDB set online with rollback immediate;", cn)
                CMD4.ExecuteNonQuery()
            Catch
            End Try

            MsgBox(ex.Message.ToString)
            If Not thWF Is Nothing Then thWF.Close()
        Finally
            cn.Close()

        End Try
    End Sub

    ''' <summary>
    ''' Switches the database to SIMPLE recovery, shrinks the log file to a 1 MB target and switches
    ''' back to FULL, all in one batch. The logical log file must be named DB_Name followed by
    ''' "_Log". The names are concatenated into the SQL because these statements take identifiers,
    ''' not parameters. The batch runs on the UI thread, so the window stops responding until it
    ''' ends, and errors are discarded.
    ''' </summary>
    Private Sub btnReduceLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReduceLog.Click
        If MsgBox("Are you sure to process DB log maintenance now ? ", vbYesNo, "Restore") = vbYes Then
            Dim sSQL As String = "ALTER DATABASE " + DB_Name + " SET RECOVERY SIMPLE;" _
            + "DBCC SHRINKFILE (" + DB_Name + "_Log, 1);" _
            + "ALTER DATABASE " + DB_Name + " SET RECOVERY FULL;"
            Dim Cnn As New SqlConnection(My.Settings.ConnStr.ToString)
            Try
                Cnn.Open()

                Dim thWF As New ProgressForm
                thWF.TimerAuto.Enabled = False
                thWF.Label1.Text = "Database Maintenance (Log compress)"
                thWF.TimerRestoreProgress.Enabled = True
                thWF.ProgressBar1.Value = 5
                thWF.Show()
                thWF.Refresh()

                Dim cmd As New SqlCommand(sSQL, Cnn)
                cmd.CommandTimeout = 0
                cmd.ExecuteNonQuery()

                ' Signals completion to ProgressForm through its sqlProgress field.
                thWF.ProgressBar1.Value = 100
                thWF.sqlProgress = True
            Catch ex As Exception

            Finally

                Cnn.Close()
            End Try
        End If
        ' Runs even when the user answered No, so the size labels are refreshed either way.
        ShowRecord()
    End Sub

    ''' <summary>
    ''' Closes the form without saving any changes.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Validates and then saves the options. Weekly needs at least one day checked and monthly at
    ''' least one month; daily has no check. Any exception while saving is discarded, and the form
    ''' closes anyway.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click

        If chkWeekly.Checked = True Then
            If chkMonday.Checked = False And chkTueday.Checked = False And chkWednesday.Checked = False And chkThrusday.Checked = False And chkFriday.Checked = False And chkSaturday.Checked = False And chkSunday.Checked = False Then
                MsgBox("You didn't select any days under Schedule Backup !", MsgBoxStyle.Exclamation, "System")
                Exit Sub
            End If

        End If


        If chkMonthly.Checked = True Then
            If chkMonth1.Checked = False And chkMonth2.Checked = False And chkMonth3.Checked = False And chkMonth4.Checked = False And chkMonth5.Checked = False And chkMonth6.Checked = False And chkMonth7.Checked = False And chkMonth8.Checked = False And chkMonth9.Checked = False And chkMonth10.Checked = False And chkMonth11.Checked = False And chkMonth12.Checked = False Then
                MsgBox("You didn't select any months under Schedule Backup !", MsgBoxStyle.Exclamation, "System")
                Exit Sub
            End If

        End If


        Try

            My.Settings.BackupLocation = txtLocation.Text


            If chkScheduleBackup.Checked = True Then
                My.Settings.ScheduleBackup = "True"
            Else
                My.Settings.ScheduleBackup = "False"
            End If

            ' If no type box is checked, BackupType keeps its earlier value.
            If chkDaily.Checked = True Then
                My.Settings.BackupType = "DAILY"
            ElseIf chkWeekly.Checked = True Then
                My.Settings.BackupType = "WEEKLY"
            ElseIf chkMonthly.Checked = True Then
                My.Settings.BackupType = "MONTHLY"
            End If

            My.Settings.BackupHour = cboHour.Text
            My.Settings.BackupMinute = cboMinute.Text
            My.Settings.BackupDay = cboDay.Text


            If chkMonday.Checked = True Then
                My.Settings.BackupMonday = "True"
            Else
                My.Settings.BackupMonday = "False"
            End If

            If chkTueday.Checked = True Then
                My.Settings.BackupTuesday = "True"
            Else
                My.Settings.BackupTuesday = "False"
            End If

            If chkWednesday.Checked = True Then
                My.Settings.BackupWednesday = "True"
            Else
                My.Settings.BackupWednesday = "False"
            End If

            If chkThrusday.Checked = True Then
                My.Settings.BackupThursday = "True"
            Else
                My.Settings.BackupThursday = "False"
            End If

            If chkFriday.Checked = True Then
                My.Settings.BackupFriday = "True"
            Else
                My.Settings.BackupFriday = "False"
            End If

            If chkSaturday.Checked = True Then
                My.Settings.BackupSaturday = "True"
            Else
                My.Settings.BackupSaturday = "False"
            End If

            If chkSunday.Checked = True Then
                My.Settings.BackupSunday = "True"
            Else
                My.Settings.BackupSunday = "False"
            End If

            If chkMonth1.Checked = True Then
                My.Settings.Backup1 = "True"
            Else
                My.Settings.Backup1 = "False"
            End If
            If chkMonth2.Checked = True Then
                My.Settings.Backup2 = "True"
            Else
                My.Settings.Backup2 = "False"
            End If
            If chkMonth3.Checked = True Then
                My.Settings.Backup3 = "True"
            Else
                My.Settings.Backup3 = "False"
            End If
            If chkMonth4.Checked = True Then
                My.Settings.Backup4 = "True"
            Else
                My.Settings.Backup4 = "False"
            End If
            If chkMonth5.Checked = True Then
                My.Settings.Backup5 = "True"
            Else
                My.Settings.Backup5 = "False"
            End If
            If chkMonth6.Checked = True Then
                My.Settings.Backup6 = "True"
            Else
                My.Settings.Backup6 = "False"
            End If
            If chkMonth7.Checked = True Then
                My.Settings.Backup7 = "True"
            Else
                My.Settings.Backup7 = "False"
            End If
            If chkMonth8.Checked = True Then
                My.Settings.Backup8 = "True"
            Else
                My.Settings.Backup8 = "False"
            End If
            If chkMonth9.Checked = True Then
                My.Settings.Backup9 = "True"
            Else
                My.Settings.Backup9 = "False"
            End If
            If chkMonth10.Checked = True Then
                My.Settings.Backup10 = "True"
            Else
                My.Settings.Backup10 = "False"
            End If
            If chkMonth11.Checked = True Then
                My.Settings.Backup11 = "True"
            Else
                My.Settings.Backup11 = "False"
            End If
            If chkMonth12.Checked = True Then
                My.Settings.Backup12 = "True"
            Else
                My.Settings.Backup12 = "False"
            End If

            If chkEnableFTP.Checked = True Then
                My.Settings.BackupEnableFTP = "True"
            Else
                My.Settings.BackupEnableFTP = "False"
            End If

            My.Settings.BackupFTPServer = txtFtpServer.Text
            My.Settings.BackupFTPLoginID = txtFTPLoginID.Text
            My.Settings.BackupFTPLoginPass = txtFTPLoginPass.Text

            If chkEventGeneralClear.Checked = True Then
                My.Settings.EventGeneralClear = "True"
            Else
                My.Settings.EventGeneralClear = "False"
            End If
            If chkEventEntryExitClear.Checked = True Then
                My.Settings.EventEntryExitClear = "True"
            Else
                My.Settings.EventEntryExitClear = "False"
            End If
            If chkAuditTrialClear.Checked = True Then
                My.Settings.AuditTrialClear = "True"
            Else
                My.Settings.AuditTrialClear = "False"
            End If
            If chkReduceLog.Checked = True Then
                My.Settings.ReduceLog = "True"
            Else
                My.Settings.ReduceLog = "False"
            End If
            ' The numeric control values are written back, and LoadConfig reads them again through
            ' Val.
            My.Settings.EventGeneralClearDay = txtEventGeneralClear.Value
            My.Settings.EventEntryExitClearDay = txtEventEntryExitClear.Value
            My.Settings.AuditTrialClearDay = txtAuditTrialClear.Value
            My.Settings.ReduceLogDay = txtReduceLog.Value
        Catch ex As Exception

        End Try
        Me.Close()
    End Sub

    ''' <summary>
    ''' Checking or unchecking this box sets all twelve month boxes the same way. Unchecking it
    ''' clears months that were checked one by one.
    ''' </summary>
    Private Sub chkALLMonth_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkALLMonth.CheckedChanged
        If chkALLMonth.Checked = True Then
            chkMonth1.Checked = True
            chkMonth2.Checked = True
            chkMonth3.Checked = True
            chkMonth4.Checked = True
            chkMonth5.Checked = True
            chkMonth6.Checked = True
            chkMonth7.Checked = True
            chkMonth8.Checked = True
            chkMonth9.Checked = True
            chkMonth10.Checked = True
            chkMonth11.Checked = True
            chkMonth12.Checked = True
        Else
            chkMonth1.Checked = False
            chkMonth2.Checked = False
            chkMonth3.Checked = False
            chkMonth4.Checked = False
            chkMonth5.Checked = False
            chkMonth6.Checked = False
            chkMonth7.Checked = False
            chkMonth8.Checked = False
            chkMonth9.Checked = False
            chkMonth10.Checked = False
            chkMonth11.Checked = False
            chkMonth12.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Checking or unchecking this box sets all seven day boxes the same way, as chkALLMonth does
    ''' for the months.
    ''' </summary>
    Private Sub chkAllDay_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAllDay.CheckedChanged
        If chkAllDay.Checked = True Then
            chkMonday.Checked = True
            chkTueday.Checked = True
            chkWednesday.Checked = True
            chkThrusday.Checked = True
            chkFriday.Checked = True
            chkSaturday.Checked = True
            chkSunday.Checked = True
        Else
            chkMonday.Checked = False
            chkTueday.Checked = False
            chkWednesday.Checked = False
            chkThrusday.Checked = False
            chkFriday.Checked = False
            chkSaturday.Checked = False
            chkSunday.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' The password dialog is modal, so aLogin is read only after it closes. If aLogin is True, the
    ''' handler shows a progress form, writes an audit entry with the two dates in yyyy/MM/dd form
    ''' and starts thDeleteTransaction.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Dim FrmVerify As New FrmVerifyPass
        FrmVerify.SetParent(Me)
        FrmVerify.ShowDialog()
        If aLogin = True Then
            Dim sSQL As String = ""
            Try
                Dim thWF As New ProgressForm
                ' Me.Enabled is True while the form can be clicked, so the auto timer starts.
                ' thDeleteTransaction turns it off after the delete.
                thWF.TimerAuto.Enabled = Me.Enabled
                thWF.Label1.Text = "Deleting transaction ..."
                thWF.TimerRestoreProgress.Enabled = True
                Me.thWF = thWF
                thWF.Show()
                thWF.Refresh()

                AuditTrial(My.Computer.Name, Me.aLoginUserID, "Delete Transaction", "Manual Delete Transaction", "Delete Transaction Between '" & Format(Me.cboDateFrom.Value, "yyyy/MM/dd") & "' To '" & Format(Me.cboDateTo.Value, "yyyy/MM/dd") & "'")

                Dim th As New System.Threading.Thread(AddressOf thDeleteTransaction)
                th.IsBackground = True
                th.Start()
            Catch ex As Exception

                MsgBox(ex.Message.ToString)
            Finally

            End Try
        End If

    End Sub

    ''' <summary>
    ''' Deletes rows where TrDate lies from the From date to the To date inclusive. Both bounds are
    ''' sent as text in yyyy/MM/dd form, and the server converts them to TrDate's type.
    ''' </summary>
    Public Sub thDeleteTransaction()
        Dim sSQL As String = ""
        Dim Cnn As New SqlConnection(Me.ConnStr)
        Try

            Cnn.Open()
            Dim dFrom As String = Format(cboDateFrom.Value, "yyyyMMdd") & " 00:00:00"
            Dim dTo As String = Format(cboDateTo.Value, "yyyyMMdd") & " 23:59:59"

            sSQL = "Delete from tblTransaction Where TrDate >=  @DateFrom AND TrDate <= @DateTo"
            Dim cmd As New SqlCommand(sSQL, Cnn)
            cmd.Parameters.AddWithValue("@DateFrom", Format(cboDateFrom.Value, "yyyy/MM/dd"))
            cmd.Parameters.AddWithValue("@DateTo", Format(cboDateTo.Value, "yyyy/MM/dd"))
            cmd.CommandTimeout = 0
            ' ExecuteNonQuery returns the number of rows deleted, which is shown in the message
            ' below.
            Dim result As Long = cmd.ExecuteNonQuery()

            If Not thWF Is Nothing Then
                thWF.ProgressBar1.Value = 100
                thWF.TimerAuto.Enabled = False
            End If

            ' MsgBox blocks this worker thread, so the progress form stays at 100 until the user
            ' clicks OK, and only then is it closed.
            MsgBox(result & " records success deleted .")

            If Not thWF Is Nothing Then
                thWF.TimerAuto.Enabled = False
                thWF.Close()
            End If

        Catch ex As Exception

            MsgBox(ex.Message.ToString)
        Finally

            Cnn.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Returns the same query text that ShowRecord runs, split over several lines. It only builds
    ''' the string and does not execute it.
    ''' </summary>
    Public Function GetSQLInfo() As String
        Return "SELECT d.server_name, d.sversion_name, d.edition, max_db_size_in_gb = CASE" & _
                  " WHEN engine_edition = 4  " & _
                  " THEN" & _
               "     CASE" & _
               "       WHEN d.sversion_name LIKE '%2012%' THEN 10" & _
               "       WHEN d.sversion_name LIKE '%2008 R2%' THEN 10" & _
               "       WHEN d.sversion_name LIKE '%2008%' THEN 4" & _
               "       WHEN d.sversion_name LIKE '%2005%' THEN 4" & _
               "  End" & _
              "      ELSE -1" & _
              "  End " & _
              " FROM (" & _
              " SELECT sversion_name = SUBSTRING(v.ver, 0, CHARINDEX('-', v.ver) - 1)," & _
              " engine_edition = SERVERPROPERTY('EngineEdition')" & _
              " , edition = SERVERPROPERTY('Edition')" & _
              " , server_name = SERVERPROPERTY('ServerName')" & _
              " FROM (SELECT ver = @@VERSION) v" & _
              " ) d "
    End Function
End Class
