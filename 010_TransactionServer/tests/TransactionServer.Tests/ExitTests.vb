Imports System.Diagnostics
Imports System.IO
Imports System.Net.Sockets
Imports System.Reflection

''' <summary>
''' T16: logout and exit. The logout ends the program, and the Exit menu item restarts it, so these
''' run last.
''' </summary>
<Collection("Exit")>
Public Class ExitTests
    Private ReadOnly app As AppHost

    Public Sub New(ByVal host As ExitHost)
        app = host.App
        app.Prepare()
    End Sub

    ' T16: the logout dialog keeps the program running on a missing or wrong login and ends it on a
    ' Systemuser's; the Exit menu item of the program started on its own restarts it.
    <Fact>
    Public Sub LogoutEndsAndExitRestartsTheProgram()
        app.Sql("DELETE FROM Systemuser")
        app.Sql("INSERT INTO Systemuser(userid, passwd) VALUES ('admin', 'secret')")
        Dim form As Form1 = app.Form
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
        Dim program As Process = Process.Start(New ProcessStartInfo("mono", "TransactionServer.exe") With {.UseShellExecute = False})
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
End Class
