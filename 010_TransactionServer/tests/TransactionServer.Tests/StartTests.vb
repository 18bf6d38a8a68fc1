<Collection("App")>
Public Class StartTests
    Private ReadOnly app As AppHost

    Public Sub New(ByVal app As AppHost)
        Me.app = app
    End Sub

    ' The main window is up and online, with its tray icon and menu, and the clock runs.
    <Fact>
    Public Sub MainWindowTrayMenuAndClock()
        Dim first As String = app.Ui(Function() app.Form.lblSystemdate.Text)
        Assert.True(AppHost.WaitUntil(Function() app.Ui(Function() app.Form.lblSystemdate.Text) <> first, 5))
        Assert.True(app.Ui(Function() app.Form.Visible AndAlso app.Form.NotifyIcon1.Visible))
        Assert.Equal({"Transaction Server", "&Exit"}, app.Ui(Function() app.Form.c_menu.Items.Cast(Of ToolStripItem)().Select(Function(i) i.Text).ToArray()))
        Assert.Equal("Status : Online", app.Ui(Function() app.Form.lblStatus.Text))
    End Sub
End Class
