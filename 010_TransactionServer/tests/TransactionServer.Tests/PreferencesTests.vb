Imports System.Diagnostics
Imports System.IO

''' <summary>
''' Preferences, opened from the Setting menu.
''' </summary>
<Collection("App")>
Public Class PreferencesTests
    Private ReadOnly app As AppHost
    Private shown As IAsyncResult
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

    ' Save refuses an empty server name, then stores the settings and the Table39 row; the form
    ' opens again on what was saved, Cancel closes it without saving, and a Save after changing one
    ' field changes only that one.
    <Fact>
    Public Sub SaveStoresSettingsAndTable39AndReopensOnThem()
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
                       prefs.chkSMTPSSL.Checked = False
                       prefs.txtEmail1.Text = "guard@example.com"
                       prefs.cboComPort.Value = 4
                       prefs.chkSendSMS.Checked = True
                       prefs.txtPhone1.Text = "+60111111111"
                       prefs.txtSIMPinNo.Text = "4321"
                       prefs.cboCCTVServer.SelectedIndex = 2
                       prefs.chkAutoStart.Checked = False
                       prefs.chkGuardTour.Checked = False
                       prefs.chkLogTA.Checked = False
                       prefs.txtPathTALog.Text = Path.Combine(AppHost.Data, "ta")
                       prefs.txtDateTimeSync.Value = 7
                   End Sub)
            Dim fields As Dictionary(Of String, String) = app.Ui(Function() FieldValues(prefs))
            Assert.Empty(app.Press(prefs.btnSave))
            app.Finish(shown)
            Assert.Equal({"server=.\SQLEXPRESS;uid=sa;pwd=" & AppHost.Password & ";database=DataDB", "server=.\SQLEXPRESS;uid=sa;pwd=" & AppHost.Password & ";database=VisDB", Path.Combine(AppHost.Data, "ta"), "7"},
                         {app.Settings.ConnStr, app.Settings.FVMSConnStr, app.Settings.TALogLocation, app.Settings.ChkSendDateTime})
            Dim row As DataRow = app.Rows("SELECT * FROM Table39").Rows(0)
            Assert.Equal({"mail.example.com", "25", "guard@example.com", "4", "TRUE", "+60111111111", app.Settings.FVMSConnStr},
                         {row("Table39_10"), row("Table39_31"), row("Table39_15"), row("Table39_23"), row("Table39_24"), row("Table39_25"), row("Table39_42")})
            Assert.Equal(7 * 60000, app.Ui(Function() app.Form.TimerDateTime.Interval))

            Dim saved As Object() = row.ItemArray
            Dim settings As String() = SettingValues()
            Dim again As Preferences = Reopen()
            Assert.Equal(fields, app.Ui(Function() FieldValues(again)))
            app.Ui(Sub() again.txtSMTPServer.Text = "other.example.com")
            Assert.Empty(app.Press(again.btnCancel))
            app.Finish(shown)
            Assert.False(app.Ui(Function() again.Visible))
            Assert.Equal(saved, app.Rows("SELECT * FROM Table39").Rows(0).ItemArray)
            Assert.Equal(settings, SettingValues())

            again = Reopen()
            app.Ui(Sub() again.txtEmail2.Text = "second@example.com")
            Assert.Empty(app.Press(again.btnSave))
            app.Finish(shown)
            saved(15) = "second@example.com"
            Assert.Equal(saved, app.Rows("SELECT * FROM Table39").Rows(0).ItemArray)
            Assert.Equal(settings, SettingValues())
        Finally
            app.ResetSettings()
        End Try
    End Sub

    Private Function Reopen() As Preferences
        shown = app.Begin(Sub() app.Form.PreferencesToolStripMenuItem.PerformClick())
        Return app.WaitFor(Of Preferences)()
    End Function

    ''' <summary>What each field of the form shows, by its name.</summary>
    Private Shared Function FieldValues(ByVal parent As Control) As Dictionary(Of String, String)
        Dim values As New Dictionary(Of String, String)
        For Each c As Control In parent.Controls
            If TypeOf c Is CheckBox Then
                values(c.Name) = CType(c, CheckBox).Checked.ToString()
            ElseIf TypeOf c Is TextBox OrElse TypeOf c Is ComboBox OrElse TypeOf c Is NumericUpDown Then
                values(c.Name) = c.Text
            Else
                For Each inner As KeyValuePair(Of String, String) In FieldValues(c)
                    values(inner.Key) = inner.Value
                Next
            End If
        Next
        Return values
    End Function

    Private Function SettingValues() As String()
        Return app.Settings.Properties.Cast(Of Configuration.SettingsProperty)().Select(Function(p) p.Name & "=" & CStr(app.Settings(p.Name))).OrderBy(Function(v) v).ToArray()
    End Function

    ' The SQL and FVMS connection tests report success with the right login and failure with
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

    ' The SMS test sends the test message through the modem on the chosen COM port.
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

    ' Test Sending Email sends one mail with the form's SMTP fields to the recipients filled in;
    ' with no server there, it shows the failure once.
    <Fact>
    Public Sub EmailTestSendsWithTheFormsSettings()
        Dim port As Integer = AppHost.FreePort()
        Dim mail As New List(Of String)
        Dim smtp As Process = AppHost.Start("/usr/bin/python3", "-u -m smtpd -n -c DebuggingServer 127.0.0.1:" & port, mail)
        Try
            app.Ui(Sub()
                       prefs.txtSMTPServer.Text = "127.0.0.1"
                       prefs.txtSMTPPort.Text = CStr(port)
                       prefs.chkSMTPSSL.Checked = False
                       prefs.txtSmtpUserName.Text = "alerts@example.com"
                       prefs.txtEmail1.Text = "guard@example.com"
                       prefs.txtEmail3.Text = "desk@example.com"
                   End Sub)
            Assert.True(AppHost.WaitUntil(Function() Net.NetworkInformation.IPGlobalProperties.GetIPGlobalProperties().GetActiveTcpListeners().Any(Function(e) e.Port = port)))
            Assert.Equal({"Message Sent ! "}, app.Press(prefs.Button2))
            Assert.True(AppHost.WaitUntil(Function() String.Join(vbLf, mail).Contains("END MESSAGE")))
            Dim message As String = String.Join(vbLf, mail)
            Assert.Contains("From: alerts@example.com", message)
            Assert.Contains("To: guard@example.com, desk@example.com", message)
            Assert.Contains("Email send from DAS System !", message)
        Finally
            AppHost.Stop(smtp)
        End Try
        app.Ui(Sub() prefs.txtSMTPPort.Text = CStr(AppHost.FreePort()))
        Assert.Equal({"Connection fail ! Make sure you enter the correct config setting ! "}, app.Press(prefs.Button2))
        Close()
    End Sub

    ' A one-day export, Date From later in the day than Date To, writes that day's entry and exit
    ' events to a text file: C0 as I, the other codes as O, with the card's staff number.
    <Fact>
    Public Sub AttendanceExport()
        app.Sql("INSERT INTO CardDB(CardNo, NAME, Region) VALUES ('0000000321', 'Ben', 'S321')")
        Dim day As Date = Now.Date
        For Each row As String() In {({"08:00:00", "C0"}), ({"17:00:00", "CI"}), ({"12:00:00", "C5"})}
            app.Sql("INSERT INTO tblTransaction(TrDate, TrTime, CardNo, UnitNo, TrCode) VALUES (@p0, @p1, '0000000321', '2', @p2)", day.ToString("yyyy/MM/dd"), row(0), row(1))
        Next
        Dim folder As String = Path.Combine(AppHost.Data, "export")
        Directory.CreateDirectory(folder)
        Dim file As String = Path.Combine(folder, Now.ToString("yyyyMMdd") & ".txt")
        app.Ui(Sub()
                   prefs.txtPathTALog.Text = folder
                   prefs.StartDate.Value = Now
                   prefs.EndDate.Value = day
               End Sub)
        Assert.Equal({"2 record successfull exported to text file." & vbCr & folder & "\" & Now.ToString("yyyyMMdd") & ".txt"}, app.Press(prefs.btnExport))
        Assert.Equal({"2,I," & day.ToString("yyyy/MM/dd") & ",08:00:00,0000000321,S321", "2,O," & day.ToString("yyyy/MM/dd") & ",17:00:00,0000000321,S321"}, IO.File.ReadAllLines(file))
        Close()
    End Sub
End Class
