Imports System.Diagnostics
Imports System.IO
Imports System.Net.Sockets
Imports System.Reflection

''' <summary>
''' Logout and exit. The logout ends the program, and the Exit menu item restarts it, so these
''' run last.
''' </summary>
<Collection("Exit")>
Public Class ExitTests
    Private ReadOnly app As AppHost

    Public Sub New(ByVal host As ExitHost)
        app = host.App
        app.Prepare()
    End Sub

    ' The logout dialog keeps the program running on a missing or wrong login and closes it on
    ' a Systemuser's; the program started on its own ends on that logout, with every setting saved
    ' as its value, and its Exit menu item restarts it.
    <Fact>
    Public Sub LogoutEndsAndExitRestartsTheProgram()
        app.Sql("DELETE FROM Systemuser")
        app.Sql("INSERT INTO Systemuser(userid, passwd) VALUES ('admin', 'secret')")
        Dim form As Form1 = app.Form
        Dim exitButton As Point = app.Ui(Function() form.PointToClient(form.tbrMainMenu.PointToScreen(form.btnClose.Bounds.Location + New Size(form.btnClose.Width \ 2, form.btnClose.Height \ 2))))
        Dim shown As IAsyncResult = app.Begin(Sub() form.btnClose.PerformClick())
        Dim logout As FrmLogout = app.WaitFor(Of FrmLogout)()
        Assert.Equal({"Please enter the login user name."}, app.Run(Sub() logout.btnOk.PerformClick()))
        app.Ui(Sub()
                   logout.txtID.Text = "admin"
                   logout.txtPassword.Text = "wrong"
               End Sub)
        Assert.Equal({"Invalid User ,Please Try Again."}, app.Run(Sub() logout.btnOk.PerformClick()))
        Assert.True(app.Ui(Function() form.Visible AndAlso form.TransServerObj.Active))
        app.Ui(Sub() logout.txtPassword.Text = "secret")
        app.Begin(Sub() logout.btnOk.PerformClick())
        Assert.True(AppHost.WaitUntil(Function() form.IsDisposed))
        Assert.False(form.TransServerObj.Active)
        Assert.False(form.NotifyIcon1.Visible)

        ' The ended program's process would have freed its sockets; this one goes on running tests.
        For Each name As String In {"udpClient", "udpClientVD"}
            CType(GetType(Form1).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form), UdpClient).Close()
        Next
        Dim home As String = Path.Combine(AppHost.Data, "home")
        Dim program As Process = StartProgram(home)
        Try
            Dim window As String = AppHost.Output("timeout", "60 xdotool search --sync --name ""^" & form.Text & "$""").Split(CChar(vbLf))(0)
            Threading.Thread.Sleep(3000)
            Assert.True(AppHost.WaitUntil(Function()
                                              AppHost.Output("xdotool", "mousemove --window " & window & " " & exitButton.X & " " & exitButton.Y & " click 1")
                                              Return AppHost.Output("xdotool", "search --onlyvisible --name ""^Login$""") <> ""
                                          End Function))
            AppHost.Output("xdotool", "type admin")
            AppHost.Output("xdotool", "key Tab")
            AppHost.Output("xdotool", "type secret")
            AppHost.Output("xdotool", "key Return")
            Assert.True(program.WaitForExit(20000))
        Finally
            If Not program.HasExited Then program.Kill()
        End Try
        Dim config As New Xml.XmlDocument
        config.Load(Directory.GetFiles(home, "user.config", SearchOption.AllDirectories).Single())
        For Each p As Configuration.SettingsProperty In app.Settings.Properties
            Assert.Equal(p.Name & "=" & CStr(p.DefaultValue), p.Name & "=" & config.SelectSingleNode("//setting[@name='" & p.Name & "']/value").InnerText.Trim())
        Next

        program = StartProgram(home)
        Try
            Dim window As String = AppHost.Output("timeout", "60 xdotool search --sync --name ""^" & form.Text & "$""").Split(CChar(vbLf))(0)
            Threading.Thread.Sleep(3000)
            AppHost.Output("xdotool", "windowfocus --sync " & window)
            AppHost.Output("xdotool", "key alt+s")
            Threading.Thread.Sleep(1000)
            AppHost.Output("xdotool", "key e")
            Assert.True(program.WaitForExit(20000))
            Dim restarted As String = ""
            Assert.True(AppHost.WaitUntil(Function()
                                              restarted = AppHost.Output("pgrep", "-f ""mono.*TransactionServer\.exe""")
                                              Return restarted <> ""
                                          End Function))
            Assert.NotEqual(CStr(program.Id), restarted)
            Process.GetProcessById(CInt(restarted.Split(CChar(vbLf))(0))).Kill()
        Finally
            If Not program.HasExited Then program.Kill()
        End Try
    End Sub

    ''' <summary>Starts the program on its own, with its settings under home.</summary>
    Private Shared Function StartProgram(ByVal home As String) As Process
        Dim start As New ProcessStartInfo("mono", "TransactionServer.exe") With {.UseShellExecute = False}
        start.EnvironmentVariables("HOME") = home
        Return Process.Start(start)
    End Function
End Class
