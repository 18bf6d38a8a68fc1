' Runs two timer-driven maintenance jobs: a scheduled SQL Server full backup with an optional FTP
' copy, and a nightly purge of old transaction and audit rows. On each backup tick the schedule
' settings decide whether StartBackupDB runs. It issues BACKUP DATABASE to a file whose name
' carries the current date, so once that file exists, later ticks the same day return at once.
' When FTP is enabled, FTPUploadFile first calls FTPMakeDir to create each folder of the remote
' path and then streams the file. Each tick handler disables its own timer while it works and
' re-enables it at the end.
Imports System.IO
Imports System.Net
Imports System.Data.SqlClient

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Database name used both as the BACKUP DATABASE target and as the prefix of every backup file
    ''' name built in the backup tick.
    ''' </summary>
    Public DB_Name As String
    ''' <summary>
    ''' The tick handlers below switch these timers off while they run and back on afterwards, so a
    ''' tick whose Try block logs an exception still leaves the timer running.
    ''' </summary>
    Friend WithEvents TimerScheduleBackup As System.Windows.Forms.Timer
    Friend WithEvents TimerDataClear As System.Windows.Forms.Timer

    Private Sub TimerScheduleBackup_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerScheduleBackup.Tick
        ' Stopped first so no further tick is raised while a long backup or upload is in progress;
        ' it is switched back on after the Try block, even when an exception was logged.
        TimerScheduleBackup.Enabled = False
        Try
            ' The yyyyMMdd stamp gives one file name per calendar day, and StartBackupDB skips all
            ' work when that day's file already exists, however many later ticks qualify.
            Dim BackupFilePath As String = My.Settings.BackupLocation & "\" & DB_Name & "_full_" & DateTime.Now.ToString("yyyyMMdd") & ".Bak"
            ' Bare file name, used as the remote file name for the FTP copy.
            Dim fileName As String = DB_Name & "_full_" & DateTime.Now.ToString("yyyyMMdd") & ".Bak"
            ' Settings are compared as strings against True, which Visual Basic converts to
            ' Boolean, so a setting whose text cannot be read as a Boolean throws here and the
            ' error is logged.
            If My.Settings.ScheduleBackup.ToString = True Then
                ' The type is matched case-insensitively through UCase; any value other than
                ' DAILY, WEEKLY or MONTHLY does nothing.
                Select Case UCase(My.Settings.BackupType.ToString)
                    Case "DAILY"
                        ' Hour and minute are tested separately. With BackupHour 2 and
                        ' BackupMinute 30, a tick at 02:45 qualifies, but one at 03:10 does not
                        ' because 10 is below 30. Val turns non-numeric text into 0.
                        If DateTime.Now.Hour >= Val(My.Settings.BackupHour.ToString) Then
                            If DateTime.Now.Minute >= Val(My.Settings.BackupMinute.ToString) Then
                                StartBackupDB(DB_Name, BackupFilePath, fileName)
                            End If
                        End If
                    Case "WEEKLY"
                        If DateTime.Now.Hour >= Val(My.Settings.BackupHour.ToString) Then
                            If DateTime.Now.Minute >= Val(My.Settings.BackupMinute.ToString) Then
                                ' Only the flag for the current weekday is consulted, so each
                                ' enabled day gets its own date-stamped backup file.
                                If DateTime.Now.DayOfWeek = System.DayOfWeek.Monday Then
                                    If My.Settings.BackupMonday.ToString = True Then StartBackupDB(DB_Name, BackupFilePath, fileName)
                                End If
                                If DateTime.Now.DayOfWeek = System.DayOfWeek.Tuesday Then
                                    If My.Settings.BackupTuesday.ToString = True Then StartBackupDB(DB_Name, BackupFilePath, fileName)
                                End If
                                If DateTime.Now.DayOfWeek = System.DayOfWeek.Wednesday Then
                                    If My.Settings.BackupWednesday.ToString = True Then StartBackupDB(DB_Name, BackupFilePath, fileName)
                                End If
                                If DateTime.Now.DayOfWeek = System.DayOfWeek.Thursday Then
                                    If My.Settings.BackupThursday.ToString = True Then StartBackupDB(DB_Name, BackupFilePath, fileName)
                                End If
                                If DateTime.Now.DayOfWeek = System.DayOfWeek.Friday Then
                                    If My.Settings.BackupFriday.ToString = True Then StartBackupDB(DB_Name, BackupFilePath, fileName)
                                End If
                                If DateTime.Now.DayOfWeek = System.DayOfWeek.Saturday Then
                                    If My.Settings.BackupSaturday.ToString = True Then StartBackupDB(DB_Name, BackupFilePath, fileName)
                                End If
                                If DateTime.Now.DayOfWeek = System.DayOfWeek.Sunday Then
                                    If My.Settings.BackupSunday.ToString = True Then StartBackupDB(DB_Name, BackupFilePath, fileName)
                                End If
                            End If
                        End If
                    Case "MONTHLY"
                        If DateTime.Now.Hour >= Val(My.Settings.BackupHour.ToString) Then
                            If DateTime.Now.Minute >= Val(My.Settings.BackupMinute.ToString) Then
                                ' The day of the month must equal BackupDay exactly, and then the
                                ' flag for the current month must be set, Backup1 for January
                                ' through Backup12 for December. A BackupDay of 31 never matches
                                ' in shorter months.
                                If DateTime.Now.Day = Val(My.Settings.BackupDay.ToString) Then
                                    Select Case DateTime.Now.Month
                                        Case 1
                                            If My.Settings.Backup1.ToString = True Then StartBackupDB(DB_Name, BackupFilePath, fileName)
                                        Case 2
                                            If My.Settings.Backup2.ToString = True Then StartBackupDB(DB_Name, BackupFilePath, fileName)
                                        Case 3
                                            If My.Settings.Backup3.ToString = True Then StartBackupDB(DB_Name, BackupFilePath, fileName)
                                        Case 4
                                            If My.Settings.Backup4.ToString = True Then StartBackupDB(DB_Name, BackupFilePath, fileName)
                                        Case 5
                                            If My.Settings.Backup5.ToString = True Then StartBackupDB(DB_Name, BackupFilePath, fileName)
                                        Case 6
                                            If My.Settings.Backup6.ToString = True Then StartBackupDB(DB_Name, BackupFilePath, fileName)
                                        Case 7
                                            If My.Settings.Backup7.ToString = True Then StartBackupDB(DB_Name, BackupFilePath, fileName)
                                        Case 8
                                            If My.Settings.Backup8.ToString = True Then StartBackupDB(DB_Name, BackupFilePath, fileName)
                                        Case 9
                                            If My.Settings.Backup9.ToString = True Then StartBackupDB(DB_Name, BackupFilePath, fileName)
                                        Case 10
                                            If My.Settings.Backup10.ToString = True Then StartBackupDB(DB_Name, BackupFilePath, fileName)
                                        Case 11
                                            If My.Settings.Backup11.ToString = True Then StartBackupDB(DB_Name, BackupFilePath, fileName)
                                        Case 12
                                            If My.Settings.Backup12.ToString = True Then StartBackupDB(DB_Name, BackupFilePath, fileName)
                                    End Select
                                End If
                            End If
                        End If
                End Select
            End If
        Catch ex As Exception
            ' Catches errors from reading settings and from the schedule checks; StartBackupDB
            ' logs its own SQL and FTP errors internally.
            SystemLog("Schedule Backup : " & ex.Message.ToString)
        Finally
        End Try
        TimerScheduleBackup.Enabled = True
    End Sub

    ''' <summary>
    ''' Backs up DB_Name to BackupFilePath and, if enabled, uploads the file by FTP under afileName.
    ''' It returns True on every path, including failures, so callers learn of failures only through
    ''' SystemLog.
    ''' </summary>
    Public Function StartBackupDB(ByVal DB_Name As String, ByVal BackupFilePath As String, ByVal afileName As String) As Boolean
        ' An existing file means today's backup is already done, so nothing is re-run or
        ' re-uploaded. A failed BACKUP that leaves no file is tried again on the next qualifying
        ' tick.
        If File.Exists(BackupFilePath) = True Then
            Return True
        Else
            Dim Conn As SqlConnection = New SqlConnection(My.Settings.ConnStr.ToString)
            Try
                Conn.Open()
                ' The database name and path are passed as parameters. The path is resolved by the
                ' SQL Server instance that writes the backup.
                Dim SqlComm As SqlCommand = New SqlCommand("BACKUP DATABASE @db TO DISK = @fn;", Conn)
                ' A value of 0 means no timeout, since a full backup can run well past the default
                ' 30 seconds.
                SqlComm.CommandTimeout = 0
                SqlComm.Parameters.AddWithValue("@db", DB_Name)
                SqlComm.Parameters.AddWithValue("@fn", BackupFilePath)
                SqlComm.ExecuteNonQuery()
                ' The upload starts only after ExecuteNonQuery has returned. A failed upload is
                ' logged, but the backup file now exists, so later ticks that day return before
                ' uploading again.
                If My.Settings.BackupEnableFTP.ToString = True Then
                    Dim BackupFile As New FileInfo(BackupFilePath)
                    If FTPUploadFile(My.Settings.BackupFTPServer.ToString, afileName, BackupFile, New System.Net.NetworkCredential(My.Settings.BackupFTPLoginID.ToString, My.Settings.BackupFTPLoginPass.ToString)) = True Then
                        SystemLog("FTP Upload Succeeded")
                    Else
                        SystemLog("FTP Upload Failed : " & BackupFilePath)
                    End If

                End If

            Catch ex As Exception
                SystemLog("StartBackupDB : " & ex.Message.ToString)
            Finally
                ' Closed in Finally so the connection is released whether or not the backup or the
                ' upload threw.
                Conn.Close()
            End Try
            Return True
        End If
    End Function

    Private Shared Function FTPUploadFile(ByVal serverPath As String, ByVal serverFile As String, ByVal LocalFile As IO.FileInfo, ByVal Cred As NetworkCredential) As Boolean
        Dim UploadResponse As FtpWebResponse = Nothing
        Dim retVal As Boolean = True

        Try
            ' Creates any missing folders of serverPath first. Its result is not checked, so a
            ' folder that could not be made causes the upload itself to fail and return False.
            FTPMakeDir(New Uri(serverPath & "/"), Cred)
            Dim Upload = CType(WebRequest.Create(serverPath & serverFile), FtpWebRequest)

            Upload.Method = WebRequestMethods.Ftp.UploadFile
            Upload.Credentials = Cred
            ' An upper bound of 100239 gives a 100240-byte buffer; the file is copied in chunks of
            ' up to that size.
            Dim bytes(100239) As Byte
            Dim numBytes As Integer

            Using fs As FileStream = New FileStream(LocalFile.ToString(), FileMode.Open)
                Using UploadStream As Stream = Upload.GetRequestStream
                    ' Do...Loop While writes before it tests, so the last pass writes zero bytes
                    ' once Read returns 0 at end of file, which adds nothing to the upload.
                    Do
                        numBytes = fs.Read(bytes, 0, bytes.Length)
                        UploadStream.Write(bytes, 0, numBytes)
                    Loop While numBytes > 0

                End Using
                ' GetResponse finishes the transfer and reports the server's result. An FTP error
                ' status throws here and makes the function return False.
                UploadResponse = CType(Upload.GetResponse, FtpWebResponse)

                UploadResponse.Close()

            End Using

        Catch ex As Exception
            ' Errors go to the console rather than to SystemLog.
            Console.WriteLine("Error in FTPUploadFile - " & ex.Message)
            If UploadResponse IsNot Nothing Then
                UploadResponse.Close()
            End If
            retVal = False
        End Try

        Return retVal

    End Function

    ''' <summary>
    ''' Creates each folder along the path of serverUri in turn, from the top down.
    ''' </summary>
    Private Shared Function FTPMakeDir(ByVal serverUri As Uri, ByVal Cred As NetworkCredential) As Boolean
        Dim Response As FtpWebResponse = Nothing
        Dim retVal As Boolean = False
        'Format of uri = ftp://[server name/IP address]/[folder name]
        Try
            Dim parseUriString() As String = serverUri.ToString.Split(New Char() {"/"c})
            Dim tempPath As String = parseUriString(0) & "//" & parseUriString(2) & "/"
            For i As Integer = 3 To parseUriString.GetUpperBound(0) - 1
                tempPath &= parseUriString(i) & "/"
                Dim makeDir As FtpWebRequest = CType(WebRequest.Create(New Uri(tempPath)), FtpWebRequest)
                makeDir.KeepAlive = True
                makeDir.Method = WebRequestMethods.Ftp.MakeDirectory
                makeDir.Credentials = Cred
                Try
                    Response = DirectCast(makeDir.GetResponse, FtpWebResponse)
                    Response.Close()
                Catch ex As Exception
                    ' A 550 reply, matched by its exact message text, is taken as the folder
                    ' already existing. Other errors are also caught here, and the next level is
                    ' still attempted.
                    If Not ex.Message = "The remote server returned an error: (550) File unavailable (e.g., file not found, no access)." Then
                        retVal = False
                    End If
                End Try
            Next

        Catch ex As Exception
            ' Reached only for failures outside the per-level requests, such as a path that cannot
            ' be turned into a Uri.
            SystemLog("Error in FTPMakeDir - " & ex.Message)
            retVal = False
            If Response IsNot Nothing Then
                Response.Close()
            End If
        End Try

        Return retVal
    End Function

    Private Sub TimerDataClear_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerDataClear.Tick
        TimerDataClear.Enabled = False
        ' Runs only from 23:30 on: the hour must be 23 and the minute 30 or more. Every tick
        ' between 23:30 and 23:59 repeats the deletes, which remove only rows still past their
        ' limit.
        If DateTime.Now.Hour >= 23 Then
            If DateTime.Now.Minute >= 30 Then
                Dim SqlStr As String = ""
                ' The three purges are independent, each with its own connection and Try block, so
                ' a failure in one is logged and the others still run.
                If My.Settings.EventGeneralClear.ToString = True Then
                    Dim Conn As SqlConnection = New SqlConnection(My.Settings.ConnStr.ToString)
                    Try
                        Conn.Open()
                        ' TrDate, a space and TrTime are combined and used as the row's date.
                        ' DATEDIFF(day, ...) counts midnights crossed. With @days 30, a row from
                        ' 31 days ago gives 31 > 30 and is deleted, while one from 30 days ago is
                        ' kept. Rows with codes Ci and C0 are left for the second purge.
                        SqlStr = "Delete from tblTransaction Where DATEDIFF(day,TrDate + ' ' + TrTime,getDate()) > @days And TrCode Not In('Ci','C0')"
                        Dim SqlComm As SqlCommand = New SqlCommand(SqlStr, Conn)
                        SqlComm.CommandTimeout = 0
                        ' The day count is sent as text, and SQL Server converts it to a number
                        ' for the comparison.
                        SqlComm.Parameters.AddWithValue("@days", My.Settings.EventGeneralClearDay.ToString)
                        SqlComm.ExecuteNonQuery()
                    Catch ex As Exception
                        SystemLog("Clear Routine 1 : " & ex.Message.ToString)
                    Finally
                        Conn.Close()
                    End Try
                End If
                If My.Settings.EventEntryExitClear.ToString = True Then
                    Dim Conn As SqlConnection = New SqlConnection(My.Settings.ConnStr.ToString)
                    Try
                        Conn.Open()
                        ' Applies the same age rule only to Ci and C0 rows, using their own
                        ' retention setting, so those codes can be kept for a different time than
                        ' other rows.
                        SqlStr = "Delete from tblTransaction Where DATEDIFF(day,TrDate + ' ' + TrTime,getDate()) > @days And TrCode In('Ci','C0')"
                        Dim SqlComm As SqlCommand = New SqlCommand(SqlStr, Conn)
                        SqlComm.CommandTimeout = 0
                        SqlComm.Parameters.AddWithValue("@days", My.Settings.EventEntryExitClearDay.ToString)
                        SqlComm.ExecuteNonQuery()
                    Catch ex As Exception
                        SystemLog("Clear Routine 2 : " & ex.Message.ToString)
                    Finally
                        Conn.Close()
                    End Try
                End If
                If My.Settings.AuditTrialClear.ToString = True Then
                    Dim Conn As SqlConnection = New SqlConnection(My.Settings.ConnStr.ToString)
                    Try
                        Conn.Open()
                        ' Audit rows are aged by aDate alone, against AuditTrialClearDay.
                        SqlStr = "Delete from tblAudittrial Where DATEDIFF(day,aDate,getDate()) > @days"
                        Dim SqlComm As SqlCommand = New SqlCommand(SqlStr, Conn)
                        SqlComm.CommandTimeout = 0
                        SqlComm.Parameters.AddWithValue("@days", My.Settings.AuditTrialClearDay.ToString)
                        SqlComm.ExecuteNonQuery()
                    Catch ex As Exception
                        SystemLog("Clear Routine 3 : " & ex.Message.ToString)
                    Finally
                        Conn.Close()
                    End Try
                End If
            End If
        End If
        TimerDataClear.Enabled = True
    End Sub

End Class
