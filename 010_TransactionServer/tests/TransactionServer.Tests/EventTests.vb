Imports System.IO
Imports TransactionServer.Module1

''' <summary>
''' Live controller events, sent by stubs/controller to the SDK stand-in while the program runs:
''' receiving and storing them, enable, disable, clear and reset, and the database
''' reconnect after failed inserts.
''' </summary>
<Collection("App")>
Public Class EventTests
    Private ReadOnly app As AppHost
    Private Const IP As String = "127.0.0.11"
    Private Const MAC As String = "00-0A-00-00-00-11"

    Public Sub New(ByVal app As AppHost)
        Me.app = app
        app.Prepare({"Main Door", IP, MAC})
        app.Sql("INSERT INTO CardDB(CardNo, NAME) VALUES ('0000000123', 'Alice Tan')")
        app.Sql("INSERT INTO TrCode(Code, TRANSACTIONS) VALUES ('C0', 'Valid Card Entry')")
    End Sub

    Private Shared Function Send(ByVal card As Integer, ByVal time As Date, Optional ByVal ip As String = IP, Optional ByVal mac As String = MAC) As String
        Return AppHost.SendEvent(ip, mac, card, "30", time)
    End Function

    Private Function Stored() As Integer
        Return CInt(app.Sql("SELECT COUNT(*) FROM tblTransaction"))
    End Function

    Private Function ListRow(ByVal card As String) As String()
        Return app.ListRow(card)
    End Function

    ' An event for a card in CardDB is listed with the card's name and the transaction text, and
    ' stored in tblTransaction and tblTransactionLive; a repeat of the same second is skipped.
    <Fact>
    Public Sub EventIsListedAndStoredOnce()
        Dim t As Date = Now.Date.AddHours(9).AddMinutes(5).AddSeconds(7)
        Send(123, t)
        Assert.True(AppHost.WaitUntil(Function() ListRow("0000000123") IsNot Nothing))
        Assert.Equal({t.ToString("yyyy/MM/dd") & " 09:05:07", "1", "Main Door", "0000000123", "Alice Tan", "Valid Card Entry"}, ListRow("0000000123"))
        Dim row As DataRow = app.Rows("SELECT * FROM tblTransaction").Rows(0)
        Assert.Equal({t.ToString("yyyy/MM/dd"), "09:05:07", "0000000123", "1", "C0", "Main Door", "Alice Tan"},
                     {row("TrDate"), row("TrTime"), row("CardNo"), row("UnitNo"), row("TrCode"), row("TrController"), row("TrName")})
        Assert.Equal(1, CInt(app.Sql("SELECT COUNT(*) FROM tblTransactionLive WHERE CardNo = '0000000123'")))

        Send(123, t)
        Send(124, t.AddSeconds(1))
        Assert.True(AppHost.WaitUntil(Function() Stored() = 2))
        Assert.Equal(1, CInt(app.Sql("SELECT COUNT(*) FROM tblTransaction WHERE CardNo = '0000000123'")))
    End Sub

    ' While live events are disabled nothing is stored; enabling again resumes.
    <Fact>
    Public Sub DisableStopsAndEnableResumesStoring()
        app.Run(Sub() app.Form.btnDisable.PerformClick())
        Assert.Equal("Status : Offline", app.Ui(Function() app.Form.lblStatus.Text))
        Send(200, Now.AddSeconds(-30))
        Threading.Thread.Sleep(1500)
        Assert.Equal(0, Stored())

        app.Run(Sub() app.Form.btnEnable.PerformClick())
        Assert.Equal("Status : Online", app.Ui(Function() app.Form.lblStatus.Text))
        Send(201, Now.AddSeconds(-20))
        Assert.True(AppHost.WaitUntil(Function() Stored() = 1))
        Assert.Equal("0000000201", app.Sql("SELECT CardNo FROM tblTransaction"))
    End Sub

    ' Clear Event List empties the list and keeps the server taking events; Reset loads and
    ' registers a controller added since, whose events are then accepted.
    <Fact>
    Public Sub ClearEventListAndReset()
        Send(300, Now.AddSeconds(-40))
        Assert.True(AppHost.WaitUntil(Function() ListRow("0000000300") IsNot Nothing))
        app.Run(Sub() app.Form.ClearEventListToolStripMenuItem.PerformClick())
        Assert.Equal(0, app.Ui(Function() app.Form.ListView1.Items.Count))
        Send(301, Now.AddSeconds(-35))
        Assert.True(AppHost.WaitUntil(Function() ListRow("0000000301") IsNot Nothing))

        app.Sql("INSERT INTO Controller(TagName, Controller_01, Controller_02, Controller_09) VALUES ('Back Door', '127.0.0.12', '1', '00-0A-00-00-00-12')")
        Send(302, Now.AddSeconds(-30), "127.0.0.12", "00-0A-00-00-00-12")
        Threading.Thread.Sleep(1500)
        Assert.Null(ListRow("0000000302"))
        app.Run(Sub() app.Form.btnReset.PerformClick())
        Assert.Equal(0, app.Ui(Function() app.Form.ListView1.Items.Count))
        Send(303, Now.AddSeconds(-25), "127.0.0.12", "00-0A-00-00-00-12")
        Assert.True(AppHost.WaitUntil(Function() ListRow("0000000303") IsNot Nothing))
        Assert.Equal("Back Door", ListRow("0000000303")(2))
    End Sub

    ' Failed inserts go to the recovery log; after five the server goes offline, and
    ' once the database is back the reconnect notice appears and events are stored again.
    <Fact>
    Public Sub ReconnectsAfterTheDatabaseComesBack()
        app.Ui(Sub() app.Form.TimerCheckDB.Interval = 300)
        app.Sql("ALTER DATABASE DataDB SET OFFLINE WITH ROLLBACK IMMEDIATE")
        Dim t As Date = Now.Date.AddHours(10)
        Try
            For i As Integer = 0 To 4
                Send(400 + i, t.AddSeconds(i))
            Next
            Assert.True(AppHost.WaitUntil(Function() app.Ui(Function() app.Form.lblStatus.Text) = "Status : Offline", 60))
            Dim recovery As String = File.ReadAllText(App_Path() & "Recovery/" & Now.ToString("yyyyMMdd") & ".Log")
            Assert.Contains("1," & IP & ",1," & t.Year & "," & t.Month & "," & t.Day & ",10,0,4,404,48", recovery)
        Finally
            app.SetOnline("DataDB")
        End Try
        Assert.True(AppHost.WaitUntil(Function() app.Ui(Function() app.Form.lblStatus.Text) = "Status : Online"))
        Assert.Contains("DB Connected", app.Ui(Function() app.Form.ListView1.Items.Cast(Of ListViewItem)().Select(Function(i) i.SubItems(5).Text).ToArray()))
        Send(123, t.AddMinutes(1))
        Assert.True(AppHost.WaitUntil(Function() Stored() = 1))
    End Sub
End Class
