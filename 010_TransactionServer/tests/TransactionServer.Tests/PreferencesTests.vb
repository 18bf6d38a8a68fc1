Imports System.Diagnostics
Imports System.IO

''' <summary>
''' T14: Preferences, opened from the Setting menu.
''' </summary>
<Collection("App")>
Public Class PreferencesTests
    Private ReadOnly app As AppHost
    Private ReadOnly shown As IAsyncResult
    Private ReadOnly prefs As Preferences

    Public Sub New(ByVal app As AppHost)
        Me.app = app
        app.Prepare()
        shown = app.Begin(Sub() app.Form.PreferencesToolStripMenuItem.PerformClick())
        prefs = app.WaitFor(Of Preferences)()
    End Sub

    Private Sub Close()
        If app.Ui(Function() prefs.Visible) Then app.Ui(Sub() prefs.Close())
        app.Finish(shown)
    End Sub

    ' T14: Save refuses an empty server name, then stores the settings and the Table39 row.
    <Fact>
    Public Sub SaveStoresSettingsAndTable39()
        Try
            app.Ui(Sub() prefs.cboInstances.Text = "")
            Assert.Equal({"Please enter the Door Access DB Server Name ! "}, app.Press(prefs.btnSave))
            app.Ui(Sub()
                       prefs.cboInstances.Text = ".\SQLEXPRESS"
                       prefs.txtLoginID2.Text = "sa"
                       prefs.txtLoginPass2.Text = AppHost.Password
                       prefs.cboInstances2.Text = ".\SQLEXPRESS"
                       prefs.txtFVMSLoginID.Text = "sa"
                       prefs.txtFVMSLoginPass.Text = AppHost.Password
                       prefs.txtSMTPServer.Text = "mail.example.com"
                       prefs.txtSMTPPort.Text = "25"
                       prefs.txtEmail1.Text = "guard@example.com"
                       prefs.cboComPort.Value = 4
                       prefs.txtPhone1.Text = "+60111111111"
                       prefs.txtPathTALog.Text = Path.Combine(AppHost.Data, "ta")
                       prefs.txtDateTimeSync.Value = 7
                   End Sub)
            Assert.Empty(app.Press(prefs.btnSave))
            app.Finish(shown)
            Assert.Equal({"server=.\SQLEXPRESS;uid=sa;pwd=" & AppHost.Password & ";database=DataDB", "server=.\SQLEXPRESS;uid=sa;pwd=" & AppHost.Password & ";database=VisDB", Path.Combine(AppHost.Data, "ta"), "7"},
                         {app.Settings.ConnStr, app.Settings.FVMSConnStr, app.Settings.TALogLocation, app.Settings.ChkSendDateTime})
            Dim row As DataRow = app.Rows("SELECT * FROM Table39").Rows(0)
            Assert.Equal({"mail.example.com", "25", "guard@example.com", "4", "TRUE", "+60111111111", app.Settings.FVMSConnStr},
                         {row("Table39_10"), row("Table39_31"), row("Table39_15"), row("Table39_23"), row("Table39_24"), row("Table39_25"), row("Table39_42")})
            Assert.Equal(7 * 60000, app.Ui(Function() app.Form.TimerDateTime.Interval))
        Finally
            app.ResetSettings()
        End Try
    End Sub

    ' T14: the SQL and FVMS connection tests report success with the right login and failure with
    ' a wrong one.
    <Fact>
    Public Sub ConnectionTests()
        app.Ui(Sub()
                   prefs.txtLoginID2.Text = "sa"
                   prefs.txtLoginPass2.Text = AppHost.Password
                   prefs.txtFVMSLoginID.Text = "sa"
                   prefs.txtFVMSLoginPass.Text = AppHost.Password
               End Sub)
        Assert.Equal({"Connect Successfull ! "}, app.Press(prefs.Button1))
        Assert.Equal({"Connect Successfull ! "}, app.Press(prefs.btnTestFVMS))
        app.Ui(Sub()
                   prefs.txtLoginPass2.Text = "wrong"
                   prefs.txtFVMSLoginPass.Text = "wrong"
               End Sub)
        Assert.Equal({"Connection fail ! Make sure you enter the correct setting ! "}, app.Press(prefs.Button1))
        Assert.Equal({"Connection fail ! Make sure you enter the correct setting ! "}, app.Press(prefs.btnTestFVMS))
        Close()
    End Sub

    ' T14: the SMS test sends the test message through the modem on the chosen COM port.
    <Fact>
    Public Sub SmsTestGoesThroughTheModem()
        Dim modem As New List(Of String)
        Dim gsm As Process = AppHost.Start(Path.Combine(AppHost.Root, "stubs/modem/modem.sh"), """" & Environment.CurrentDirectory & """ 8", modem)
        Try
            Assert.True(AppHost.WaitUntil(Function() File.Exists("COM8")))
            app.Ui(Sub()
                       prefs.cboComPort.Value = 8
                       prefs.txtSIMPinNo.Text = "4321"
                       prefs.txtSMSServiceCenter.Text = "+60120000000"
                       prefs.txtPhone1.Text = "+60133333333"
                   End Sub)
            Assert.Equal({"Message Sent ! "}, app.Press(prefs.Button5))
            Assert.True(AppHost.WaitUntil(Function() String.Join(vbLf, modem).Contains("SMS send from DAS System !")))
            Dim sms As String = String.Join(vbLf, modem)
            Assert.Contains("AT+CPIN=""4321""", sms)
            Assert.Contains("AT+CSCA=""+60120000000""", sms)
            Assert.Contains("AT+CMGS=""+60133333333""", sms)
        Finally
            AppHost.Stop(gsm)
        End Try
        Close()
    End Sub

    ' T14: the attendance export writes the entry and exit events of the date range to a text file:
    ' C0 as I, the other codes as O, with the card's staff number.
    <Fact>
    Public Sub AttendanceExport()
        app.Sql("INSERT INTO CardDB(CardNo, NAME, Region) VALUES ('0000000321', 'Ben', 'S321')")
        Dim day As Date = Now.Date.AddDays(-1)
        For Each row As String() In {({"08:00:00", "C0"}), ({"17:00:00", "CI"}), ({"12:00:00", "C5"})}
            app.Sql("INSERT INTO tblTransaction(TrDate, TrTime, CardNo, UnitNo, TrCode) VALUES (@p0, @p1, '0000000321', '2', @p2)", day.ToString("yyyy/MM/dd"), row(0), row(1))
        Next
        Dim folder As String = Path.Combine(AppHost.Data, "export")
        Directory.CreateDirectory(folder)
        Dim file As String = Path.Combine(folder, Now.ToString("yyyyMMdd") & ".txt")
        app.Ui(Sub()
                   prefs.txtPathTALog.Text = folder
                   prefs.StartDate.Value = day
                   prefs.EndDate.Value = day
               End Sub)
        Assert.Equal({"2 record successfull exported to text file." & vbCr & folder & "\" & Now.ToString("yyyyMMdd") & ".txt"}, app.Press(prefs.btnExport))
        Assert.Equal({"2,I," & day.ToString("yyyy/MM/dd") & ",08:00:00,0000000321,S321", "2,O," & day.ToString("yyyy/MM/dd") & ",17:00:00,0000000321,S321"}, IO.File.ReadAllLines(file))
        Close()
    End Sub
End Class
