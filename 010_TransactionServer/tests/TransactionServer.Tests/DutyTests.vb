Imports System.IO
Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' Form1's toolbar jobs and the duties that follow an event: door and FP device status,
''' date and time to the controllers, the attendance log and CCTV forwarding.
''' </summary>
<Collection("App")>
Public Class DutyTests
    Private ReadOnly app As AppHost
    Private Const IP As String = "127.0.0.13"
    Private Const MAC As String = "00-0A-00-00-00-13"

    Public Sub New(ByVal app As AppHost)
        Me.app = app
        app.Prepare({"Main Door", IP, MAC})
        app.Sql("INSERT INTO CardDB(CardNo, NAME, Region) VALUES ('0000000123', 'Alice Tan', 'S100')")
        app.Sql("INSERT INTO TrCode(Code, TRANSACTIONS) VALUES ('C0', 'Valid Card Entry')")
    End Sub

    ' Door Status pings each controller and lists it; FP Device Status lists Table43's devices.
    <Fact>
    Public Sub DoorAndFingerprintDeviceStatus()
        app.Sql("INSERT INTO Table43(Table43_01, Table43_02, Table43_05) VALUES ('FP Lobby', '127.0.0.21', '1')")
        app.Run(Sub() app.Form.btnDoorStatus.PerformClick())
        Assert.Equal(1, app.Ui(Function() app.Form.TabControl1.SelectedIndex))
        Assert.Equal({"", "Main Door", IP, "1", MAC, "Online"}, app.Ui(Function() AppHost.Texts(app.Form.ListViewDoor.Items(0))))
        app.Run(Sub() app.Form.ToolStripButton2.PerformClick())
        Assert.Equal(2, app.Ui(Function() app.Form.TabControl1.SelectedIndex))
        Assert.Equal({"", "FP Lobby", "127.0.0.21", "Online"}, app.Ui(Function() AppHost.Texts(app.Form.ListViewFP.Items(0))))
    End Sub

    ' The Sync button, the Update Controller Date menu item and TimerDateTime each send the
    ' date/time packet that the controller prints.
    <Fact>
    Public Sub DateAndTimeReachTheControllers()
        Dim lines As New List(Of String)
        Dim device As Process = AppHost.ListenController(IP, lines)
        Try
            Dim sent As Func(Of Integer) = Function() lines.Where(Function(l) l.StartsWith("DATETIME")).Count()
            app.Run(Sub() app.Form.btnSync.PerformClick())
            Assert.True(AppHost.WaitUntil(Function() sent() = 1))
            app.Run(Sub() app.Form.ControllerDateToolStripMenuItem.PerformClick())
            Assert.True(AppHost.WaitUntil(Function() sent() = 2))
            app.Ui(Sub() app.Form.TimerDateTime.Interval = 300)
            Assert.True(AppHost.WaitUntil(Function() sent() >= 3))
            app.Ui(Sub() app.Form.TimerDateTime.Interval = 300000)
            Assert.Matches("^DATETIME from 127\.0\.0\.1 " & Now.ToString("yyyy-MM-dd") & " \d\d:\d\d:\d\d checksum=ok$", lines.First(Function(l) l.StartsWith("DATETIME")))
            Assert.NotNull(app.ListRow("FFFFFFFFFF"))
            Assert.Equal("Sync Date Time : Main Door (" & IP & ")", app.ListRow("FFFFFFFFFF")(5))
        Finally
            AppHost.Stop(device)
        End Try
    End Sub

    ' A C0 event writes an "I" line and a CI event an "O" line to the day's attendance file.
    <Fact>
    Public Sub AttendanceLogLines()
        Dim t As Date = Now.Date.AddHours(8).AddMinutes(1)
        Dim file As String = app.Settings.TALogLocation & t.ToString("yyyyMMdd") & ".txt"
        If IO.File.Exists(file) Then IO.File.Delete(file)
        AppHost.SendEvent(IP, MAC, 123, "30", t)
        AppHost.SendEvent(IP, MAC, 123, "69", t.AddHours(9))
        Assert.True(AppHost.WaitUntil(Function() IO.File.Exists(file) AndAlso IO.File.ReadAllLines(file).Length = 2))
        Assert.Equal({"1,I," & t.ToString("yyyy/MM/dd") & ",08:01:00,0000000123,S100", "1,O," & t.ToString("yyyy/MM/dd") & ",17:01:00,0000000123,S100"}, IO.File.ReadAllLines(file))
    End Sub

    ' Started from Preferences, CCTV gets a line for each event and for the alarm trigger test;
    ' stopped, it gets no more.
    <Fact>
    Public Sub EventsAreForwardedToTheCctvReceiver()
        Dim receiver As New TcpListener(IPAddress.Loopback, 0)
        receiver.Start()
        Dim port As Integer = CType(receiver.LocalEndpoint, IPEndPoint).Port
        Dim shown As IAsyncResult = app.Begin(Sub() app.Form.PreferencesToolStripMenuItem.PerformClick())
        Dim prefs As Preferences = app.WaitFor(Of Preferences)()
        app.Ui(Sub()
                   prefs.TabControl1.SelectedTab = prefs.TabPage5
                   prefs.txtCCTVIP.Text = "127.0.0.1"
                   prefs.txtCCTVPort.Text = CStr(port)
                   prefs.btnStart.PerformClick()
               End Sub)
        Assert.Equal("Stop Services", app.Ui(Function() prefs.btnStart.Text))
        Dim reader As New StreamReader(receiver.AcceptTcpClient().GetStream())

        AppHost.SendEvent(IP, MAC, 123, "30", Now.Date.AddHours(7))
        Assert.Matches("^1,127\.0\.0\.13,Main Door,\d{4},\d\d,\d\d,\d\d,\d\d,\d\d,0000000123,C0,Valid Card Entry$", reader.ReadLine())
        Assert.True(AppHost.WaitUntil(Function() app.Ui(Function() app.Form.ListView1.Items.Cast(Of ListViewItem)().Any(Function(i) i.SubItems(1).Text = "CCTV"))))

        Dim test As IAsyncResult = app.Begin(Sub() prefs.btnsync.PerformClick())
        Assert.Equal({"Send Success ! "}, app.Finish(test))
        Assert.Matches("^00001,127\.0\.0\.1,CF OFFICE,.*,0000000001,C%,Alarm Zone Activated$", reader.ReadLine())

        app.Ui(Sub() prefs.btnStart.PerformClick())
        Assert.Equal("Start Services", app.Ui(Function() prefs.btnStart.Text))
        Assert.Null(reader.ReadLine())
        app.Ui(Sub() prefs.Close())
        app.Finish(shown)
        receiver.Stop()
    End Sub
End Class
