Imports System.Diagnostics
Imports System.IO
Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' Database Maintenance (FrmDB), opened from the Setting menu.
''' </summary>
<Collection("App")>
Public Class MaintenanceTests
    Private ReadOnly app As AppHost
    Private ReadOnly shown As IAsyncResult
    Private ReadOnly form As FrmDB

    Public Sub New(ByVal app As AppHost)
        Me.app = app
        app.Prepare()
        shown = app.Begin(Sub() app.Form.ToolStripMenuItem1.PerformClick())
        form = app.WaitFor(Of FrmDB)()
    End Sub

    Private Sub Close()
        If app.Ui(Function() form.Visible) Then app.Ui(Sub() form.Close())
        app.Finish(shown)
    End Sub

    Private Function Count(ByVal query As String) As Integer
        Try
            Return CInt(app.Sql(query))
        Catch ex As SqlException
            Return -1
        End Try
    End Function

    ' The form shows the server and the database file sizes that the server reports.
    <Fact>
    Public Sub ShowsServerAndFileInformation()
        Assert.EndsWith("\SQLEXPRESS", app.Ui(Function() form.lblSqlServer.Text))
        Assert.Matches("^\(.*2012.*\)$", app.Ui(Function() form.lblSqlserverver.Text))
        Assert.Matches("^\d+ MB / 10 GB$", app.Ui(Function() form.lblDBSize.Text))
        Assert.Matches("^\d+ MB$", app.Ui(Function() form.lblDBLogZie.Text))
        Close()
    End Sub

    ' Backup Now writes the day's .Bak file; Restore Now brings back what it held.
    <Fact>
    Public Sub BackupNowThenRestoreNow()
        Dim folder As String = Path.Combine(AppHost.Data, "manual")
        Directory.CreateDirectory(folder)
        Dim bak As String = Path.Combine(folder, "DataDB_full_" & Now.ToString("yyyyMMdd") & ".Bak")
        File.Delete(bak)
        app.Sql("INSERT INTO CardDB(CardNo, NAME) VALUES ('0000000901', 'Kept')")
        app.Ui(Sub() form.txtLocation.Text = folder)
        Assert.Equal({"Are you sure to backup the database now ? "}, app.Press(form.btnBackupNow, "Yes"))
        Assert.True(AppHost.WaitUntil(Function() File.Exists(bak) AndAlso New FileInfo(bak).Length > 0))

        app.Sql("DELETE FROM CardDB")
        app.Ui(Sub() form.txtLocationRestore.Text = bak)
        Assert.Equal({"Are you sure to restore the database now ? "}, app.Press(form.btnRestoreNow, "Yes"))
        Assert.True(AppHost.WaitUntil(Function() Count("SELECT COUNT(*) FROM CardDB WHERE NAME = 'Kept'") = 1, 30))
        Close()
    End Sub

    ' A restore from a file that isn't there is refused with the form's message; one from a file
    ' that is no backup fails with the server's message and leaves the database online.
    <Fact>
    Public Sub RestoreNeedsAnExistingBackup()
        app.Ui(Sub() form.txtLocationRestore.Text = Path.Combine(AppHost.Data, "missing.Bak"))
        Assert.Equal({"Are you sure to restore the database now ? ", "File not found ! "}, app.Press(form.btnRestoreNow, "Yes", "OK"))
        Dim notes As String = Path.Combine(AppHost.Data, "notes.Bak")
        File.WriteAllText(notes, "This file holds notes, not a backup.")
        app.Ui(Sub() form.txtLocationRestore.Text = notes)
        Try
            Dim texts As List(Of String) = app.Press(form.btnRestoreNow, "Yes", "OK")
            If texts.Count = 1 Then texts.Add(app.Answer())
            Assert.Contains("incorrectly formed", texts(1))
            Assert.Equal(0, Count("SELECT COUNT(*) FROM CardDB"))
        Finally
            app.SetOnline("DataDB")
        End Try
        Close()
    End Sub

    ' Reduce Log shrinks the database's log file.
    <Fact>
    Public Sub ReduceLogShrinksTheLogFile()
        For i As Integer = 1 To 200
            app.Sql("INSERT INTO tblAuditTrial(aAction) VALUES (@p0)", New String("x"c, 500))
        Next
        app.Sql("DELETE FROM tblAuditTrial")
        Dim before As Integer = CInt(app.Sql("SELECT size FROM sys.database_files WHERE type_desc = 'LOG'"))
        Assert.Equal({"Are you sure to process DB log maintenance now ? "}, app.Press(form.btnReduceLog, "Yes"))
        Assert.True(CInt(app.Sql("SELECT size FROM sys.database_files WHERE type_desc = 'LOG'")) < before)
        Close()
    End Sub

    ' Delete Transactions asks for a Systemuser login first; a wrong password deletes nothing,
    ' the right one deletes the rows in the date range and writes the audit row.
    <Fact>
    Public Sub DeleteTransactionsBehindThePasswordCheck()
        app.Sql("DELETE FROM Systemuser")
        app.Sql("INSERT INTO Systemuser(userid, passwd) VALUES ('admin', 'secret')")
        Dim day As Date = Now.Date.AddDays(-3)
        For Each d As Date In {day, day, day, Now.Date}
            app.Sql("INSERT INTO tblTransaction(TrDate, TrTime, CardNo, TrCode) VALUES (@p0, '08:00:00', '0000000001', 'C0')", d.ToString("yyyy/MM/dd"))
        Next
        app.Ui(Sub()
                   form.cboDateFrom.Value = day
                   form.cboDateTo.Value = day
               End Sub)

        Dim asked As IAsyncResult = app.Begin(Sub() AppHost.Click(form.Button6))
        Dim verify As FrmVerifyPass = app.WaitFor(Of FrmVerifyPass)()
        Assert.Equal({"Please enter the login user name."}, app.Run(Sub() verify.btnOk.PerformClick()))
        app.Ui(Sub()
                   verify.txtID.Text = "admin"
                   verify.txtPassword.Text = "wrong"
               End Sub)
        Assert.Equal({"Invalid User ,Please Try Again."}, app.Run(Sub() verify.btnOk.PerformClick()))
        app.Ui(Sub() verify.btnCancel.PerformClick())
        app.Finish(asked)
        Assert.Equal(4, Count("SELECT COUNT(*) FROM tblTransaction"))

        asked = app.Begin(Sub() AppHost.Click(form.Button6))
        verify = app.WaitFor(Of FrmVerifyPass)()
        app.Ui(Sub()
                   verify.txtID.Text = "admin"
                   verify.txtPassword.Text = "secret"
                   verify.btnOk.PerformClick()
               End Sub)
        Dim texts As List(Of String) = app.Finish(asked)
        If texts.Count = 0 Then texts.Add(app.Answer())
        Assert.Equal({"3 records success deleted ."}, texts)
        Assert.Equal(1, Count("SELECT COUNT(*) FROM tblTransaction"))
        Assert.Equal("admin", app.Sql("SELECT aUserID FROM tblAuditTrial WHERE aModule = 'Delete Transaction'"))
        Close()
    End Sub

    ' FTP Test Connection reports whether the FTP server answers.
    <Fact>
    Public Sub FtpTestConnection()
        Dim port As Integer = AppHost.FreePort()
        Dim ftp As Process = AppHost.Start("/usr/bin/python3", "-m pyftpdlib -i 127.0.0.1 -p " & port & " -d " & AppHost.Data)
        Try
            Threading.Thread.Sleep(1000)
            app.Ui(Sub()
                       form.txtFtpServer.Text = "ftp://127.0.0.1:" & port & "/"
                       form.txtFTPLoginID.Text = "anonymous"
                       form.txtFTPLoginPass.Text = "guest@example.com"
                   End Sub)
            Assert.Equal({"FTP Server connect success !"}, app.Press(form.btnTestRemoteServer))
        Finally
            AppHost.Stop(ftp)
        End Try
        Assert.Equal({"FTP Server doesn't exist or communicate fail !"}, app.Press(form.btnTestRemoteServer))
        ' A plain host name is no ftp:// address, and gets the same message.
        app.Ui(Sub() form.txtFtpServer.Text = "127.0.0.1")
        Assert.Equal({"FTP Server doesn't exist or communicate fail !"}, app.Press(form.btnTestRemoteServer))
        Close()
    End Sub

    ' Save refuses a weekly schedule without a day, then stores the settings and closes.
    <Fact>
    Public Sub SaveStoresTheSchedule()
        Try
            app.Ui(Sub()
                       form.chkWeekly.Checked = True
                       form.chkAllDay.Checked = False
                       form.cboHour.Text = "04"
                       form.txtFtpServer.Text = "ftp://127.0.0.1/saved/"
                   End Sub)
            Assert.Equal({"You didn't select any days under Schedule Backup !"}, app.Press(form.Button5))
            Assert.True(app.Ui(Function() form.Visible))
            app.Ui(Sub() form.chkMonday.Checked = True)
            app.Press(form.Button5)
            app.Finish(shown)
            Assert.Equal({"WEEKLY", "04", "True", "False", "ftp://127.0.0.1/saved/"},
                         {app.Settings.BackupType, app.Settings.BackupHour, app.Settings.BackupMonday, app.Settings.BackupTuesday, app.Settings.BackupFTPServer})
        Finally
            app.ResetSettings()
        End Try
    End Sub
End Class
