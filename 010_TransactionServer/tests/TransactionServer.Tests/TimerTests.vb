Imports System.Diagnostics
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports TransactionServer.Module1

''' <summary>
''' The background duties that Form1's timers run: guard tour, visitor card deletion,
''' scheduled backup with FTP upload, nightly data clearing and the timed server restart.
''' </summary>
<Collection("App")>
Public Class TimerTests
    Private ReadOnly app As AppHost
    Private Const IP As String = "127.0.0.15"
    Private Const MAC As String = "00-0A-00-00-00-15"

    Public Sub New(ByVal app As AppHost)
        Me.app = app
        app.Prepare({"Patrol Door", IP, MAC})
    End Sub

    Private Function VisDB(ByVal query As String, ByVal ParamArray values() As Object) As Object
        Return AppHost.SqlOn(app.Settings.FVMSConnStr, query, values)
    End Function

    ' Today's route process rows are made from the route; a checkpoint tapped in its window is a
    ' valid entry, one missed past its grace period is absent, with the tour's alarm rows.
    <Fact>
    Public Sub GuardTourMarksValidEntryAndAbsence()
        For Each table As String In {"GTRoute", "GTTimeSchedule", "GTRouteProcess", "GTAlarmTransaction"}
            app.Sql("DELETE FROM " & table)
        Next
        Dim begin As Date = Now.AddMinutes(-20)
        app.Sql("INSERT INTO GTTimeSchedule(SchID, StartTime1, EndTime1, StartTime2, EndTime2, StartTime3, EndTime3, StartTime4, EndTime4, StartTime5, EndTime5, StartTime6, EndTime6, StartTime7, EndTime7, GracePeriod) " &
                "VALUES (1, @p0, @p1, @p0, @p1, @p0, @p1, @p0, @p1, @p0, @p1, @p0, @p1, @p0, @p1, 1)", begin.ToString("HH:mm"), begin.AddMinutes(10).ToString("HH:mm"))
        app.Sql("INSERT INTO GTRoute(RouteID, SchID, Status, CardNo1, CardNo2, CardNo3, CP1, CPMin1, CP2, CPMin2) VALUES (7, 1, 'True', '0000000777', '', '', 'Patrol Door', 5, 'Patrol Door', 5)")
        app.Sql("INSERT INTO CardDB(CardNo, NAME) VALUES ('0000000777', 'Guard Lee')")
        Dim tap As Date = begin.AddMinutes(2)
        app.Sql("INSERT INTO tblTransaction(TrDate, TrTime, CardNo, TrController, TrName, TrCode) VALUES (@p0, @p1, '0000000777', 'Patrol Door', 'Guard Lee', 'C0')", tap.ToString("yyyy/MM/dd"), tap.ToString("HH:mm:00"))
        ' Route 8's grace period runs past midnight (the clock is past 23:00), and its tap has no name.
        app.Sql("INSERT INTO GTTimeSchedule(SchID, StartTime1, EndTime1, StartTime2, EndTime2, StartTime3, EndTime3, StartTime4, EndTime4, StartTime5, EndTime5, StartTime6, EndTime6, StartTime7, EndTime7, GracePeriod) " &
                "VALUES (2, @p0, @p1, @p0, @p1, @p0, @p1, @p0, @p1, @p0, @p1, @p0, @p1, @p0, @p1, 120)", begin.ToString("HH:mm"), begin.AddMinutes(10).ToString("HH:mm"))
        app.Sql("INSERT INTO GTRoute(RouteID, SchID, Status, CardNo1, CardNo2, CardNo3, CP1, CPMin1) VALUES (8, 2, 'True', '0000000888', '', '', 'Patrol Door', 5)")
        app.Sql("INSERT INTO tblTransaction(TrDate, TrTime, CardNo, TrController, TrCode) VALUES (@p0, @p1, '0000000888', 'Patrol Door', 'C0')", tap.ToString("yyyy/MM/dd"), tap.ToString("HH:mm:00"))

        Assert.True(AppHost.WaitUntil(Function() CInt(app.Sql("SELECT COUNT(*) FROM GTAlarmTransaction")) = 7))
        Assert.Equal({"01", "Patrol Door", "Valid Entry", "0000000888", ""}, app.Rows("SELECT Location, [CheckPoint], Status, CardNo, Name FROM GTRouteProcess WHERE RouteID = 8").Rows(0).ItemArray.Select(Function(v) v.ToString()).ToArray())
        Dim process As DataTable = app.Rows("SELECT Location, [CheckPoint], Status, CardNo, Name FROM GTRouteProcess WHERE RouteID = 7 ORDER BY Location")
        Assert.Equal({"01", "Patrol Door", "Valid Entry", "0000000777", "Guard Lee"}, process.Rows(0).ItemArray.Select(Function(v) v.ToString()).ToArray())
        Assert.Equal({"02", "Patrol Door", "Absent"}, process.Rows(1).ItemArray.Take(3).Select(Function(v) v.ToString()).ToArray())
        Assert.Equal({"Tour Start", "Valid Entry", "Absent", "Tour End"}, app.Rows("SELECT Status FROM GTAlarmTransaction WHERE RouteID = '7' ORDER BY ID").Rows.Cast(Of DataRow)().Select(Function(r) r(0).ToString()).ToArray())
    End Sub

    ' FVMS off: a visitor card's exit at a door of the visitor group sends the delete packet
    ' to the controllers, and the visitor is moved from VisitorDetails to VisitorDetailsTmp.
    <Fact>
    Public Sub VisitorCardIsDeletedAndVisitorMoved()
        app.Sql("INSERT INTO Table42(Table42_01) VALUES ('Patrol Door')")
        app.Sql("INSERT INTO VisitorDetails(CardNo, Name, AccessLevel) VALUES ('0000000555', 'Visitor One', '01')")
        Dim lines As New List(Of String)
        Dim device As Process = AppHost.ListenController(IP, lines)
        Try
            AppHost.SendEvent(IP, MAC, 555, "69", Now.AddSeconds(-10))
            Assert.True(AppHost.WaitUntil(Function() lines.Contains("DELETECARD from 127.0.0.1 card=555 checksum=ok")))
            Assert.True(AppHost.WaitUntil(Function() CInt(app.Sql("SELECT COUNT(*) FROM tblTransaction4")) = 0))
            Assert.Equal(0, CInt(app.Sql("SELECT COUNT(*) FROM VisitorDetails")))
            Assert.Equal("Visitor One", app.Sql("SELECT Name FROM VisitorDetailsTmp WHERE CardNo = '0000000555'"))
        Finally
            AppHost.Stop(device)
        End Try
    End Sub

    ' FVMS on: the visitor's open check-in in the visitor system is checked out instead, at
    ' the program's clock.
    <Fact>
    Public Sub VisitorIsCheckedOutInTheVisitorSystem()
        app.Sql("INSERT INTO Table42(Table42_01) VALUES ('Patrol Door')")
        VisDB("DELETE FROM vis_VisitorCheckInRecord")
        VisDB("INSERT INTO vis_VisitorCheckInRecord(CardNo, VisitorName, CheckInDateTime) VALUES ('556', 'Visitor Two', @p0)", Now.Date.AddSeconds(1))
        Dim lines As New List(Of String)
        Dim device As Process = AppHost.ListenController(IP, lines)
        app.Settings.FVMSEnable = True
        Try
            Dim sent As Date = Now
            AppHost.SendEvent(IP, MAC, 556, "69", Now.AddSeconds(-15))
            Assert.True(AppHost.WaitUntil(Function() lines.Contains("DELETECARD from 127.0.0.1 card=556 checksum=ok")))
            Assert.True(AppHost.WaitUntil(Function() VisDB("SELECT CheckOutDateTime FROM vis_VisitorCheckInRecord") IsNot DBNull.Value))
            Assert.InRange(CDate(VisDB("SELECT CheckOutDateTime FROM vis_VisitorCheckInRecord")), sent.AddSeconds(-1), Now.AddSeconds(1))
            Assert.True(AppHost.WaitUntil(Function() CInt(app.Sql("SELECT COUNT(*) FROM tblTransaction4")) = 0))
            Assert.Equal("Visitor Two", app.ListRow("0000000556")(4))
        Finally
            app.Settings.FVMSEnable = False
            AppHost.Stop(device)
        End Try
    End Sub

    ' The scheduled backup writes the day's .Bak file and uploads it to the FTP server.
    <Fact>
    Public Sub ScheduledBackupIsWrittenAndUploaded()
        Dim port As Integer = AppHost.FreePort()
        Dim ftpRoot As String = Path.Combine(AppHost.Data, "ftp")
        Directory.CreateDirectory(ftpRoot)
        Dim ftp As Process = AppHost.Start("/usr/bin/python3", "-m pyftpdlib -i 127.0.0.1 -p " & port & " -w -d " & ftpRoot)
        Dim name As String = "DataDB_full_" & Now.ToString("yyyyMMdd") & ".Bak"
        Dim bak As String = Path.Combine(app.Settings.BackupLocation, name)
        Dim uploaded As String = Path.Combine(ftpRoot, "backups", name)
        app.Settings.BackupEnableFTP = "True"
        app.Settings.BackupFTPServer = "ftp://127.0.0.1:" & port & "/backups/"
        app.Settings.BackupFTPLoginID = "anonymous"
        app.Settings.BackupFTPLoginPass = "guest@example.com"
        Try
            Threading.Thread.Sleep(1000)
            File.Delete(bak)
            app.Ui(Sub() app.Form.TimerScheduleBackup.Interval = 300)
            Assert.True(AppHost.WaitUntil(Function() File.Exists(uploaded) AndAlso New FileInfo(uploaded).Length = New FileInfo(bak).Length, 30))
            Assert.True(New FileInfo(bak).Length > 0)
        Finally
            app.Ui(Sub() app.Form.TimerScheduleBackup.Interval = 60000)
            AppHost.Stop(ftp)
        End Try
    End Sub

    ' From 23:30 the nightly clearing deletes events and audit rows older than the set days;
    ' newer rows stay.
    <Fact>
    Public Sub NightlyClearingDeletesOldRows()
        app.Sql("DELETE FROM tblAuditTrial")
        Dim old As String = Now.AddDays(-400).ToString("yyyy/MM/dd"), recent As String = Now.AddDays(-10).ToString("yyyy/MM/dd")
        For Each row As String() In {({old, "C1"}), ({old, "C0"}), ({old, "CI"}), ({recent, "C1"}), ({recent, "C0"})}
            app.Sql("INSERT INTO tblTransaction(TrDate, TrTime, CardNo, TrCode) VALUES (@p0, '08:00:00', '0000000001', @p1)", row(0), row(1))
        Next
        app.Sql("INSERT INTO tblAuditTrial(aDate, aAction) VALUES (@p0, 'old')", Now.AddDays(-400))
        app.Sql("INSERT INTO tblAuditTrial(aDate, aAction) VALUES (@p0, 'recent')", Now.AddDays(-10))
        Try
            app.AdvanceClock(Now.Date.AddHours(23).AddMinutes(30).AddSeconds(5))
            app.Ui(Sub() app.Form.TimerDataClear.Interval = 300)
            Assert.True(AppHost.WaitUntil(Function() CInt(app.Sql("SELECT COUNT(*) FROM tblTransaction")) = 2))
            Assert.Equal({recent}, app.Rows("SELECT DISTINCT TrDate FROM tblTransaction").Rows.Cast(Of DataRow)().Select(Function(r) r(0).ToString()).ToArray())
            Assert.True(AppHost.WaitUntil(Function() CInt(app.Sql("SELECT COUNT(*) FROM tblAuditTrial")) = 1))
            Assert.Equal("recent", app.Sql("SELECT aAction FROM tblAuditTrial"))
        Finally
            app.Ui(Sub() app.Form.TimerDataClear.Interval = 120000)
        End Try
    End Sub

    ' At twenty-five (or forty-five) past the hour the transaction server is restarted and the list cleared;
    ' events are taken again afterwards.
    <Fact>
    Public Sub ServerRestartsAtTwentyFivePast()
        AppHost.SendEvent(IP, MAC, 601, "30", Now.AddSeconds(-5))
        Assert.True(AppHost.WaitUntil(Function() app.ListRow("0000000601") IsNot Nothing))
        Try
            app.AdvanceClock(Now.Date.AddHours(Now.Hour).AddMinutes(If(Now.Minute < 25, 25, 45)))
            app.Ui(Sub() app.Form.TimerCheckRestart.Interval = 300)
            Assert.True(AppHost.WaitUntil(Function() app.Ui(Function() app.Form.ListView1.Items.Count) = 0))
            Assert.Contains("Reactive TS Server", File.ReadAllText(App_Path() & "SystemLog/" & Now.ToString("yyyyMMdd") & ".Log"))
        Finally
            app.Ui(Sub() app.Form.TimerCheckRestart.Interval = 60000)
            app.AdvanceClock(Now.Date.AddHours(Now.Hour).AddMinutes(Now.Minute + 1))
        End Try
        AppHost.SendEvent(IP, MAC, 602, "30", Now.AddSeconds(-5))
        Assert.True(AppHost.WaitUntil(Function() app.ListRow("0000000602") IsNot Nothing))
    End Sub
End Class
