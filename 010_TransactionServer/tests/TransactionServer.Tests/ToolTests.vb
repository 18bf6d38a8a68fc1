Imports System.Diagnostics
Imports System.IO
Imports System.IO.Compression
Imports System.Reflection
Imports TransactionServer.Module1

''' <summary>
''' The program's other forms and menus: the import tool, the Tester and Internal Test menus,
''' Insert Visitor DB, Card Audit, the Backup form and About.
''' </summary>
<Collection("App")>
Public Class ToolTests
    Private ReadOnly app As AppHost

    Public Sub New(ByVal app As AppHost)
        Me.app = app
        app.Prepare()
    End Sub

    ''' <summary>The texts of the workbook's shared strings, read straight from the .xlsx package.</summary>
    Private Shared Function WorkbookTexts(ByVal file As String) As String
        Using zip As ZipArchive = ZipFile.OpenRead(file)
            Using reader As New StreamReader(zip.GetEntry("xl/sharedStrings.xml").Open())
                Return reader.ReadToEnd()
            End Using
        End Using
    End Function

    ' Both sample-file links write a workbook with the template's columns and sample row.
    <Fact>
    Public Sub SampleFilesAreWrittenThroughExcel()
        ' The Excel stand-in is installed: it registers itself as Excel does.
        Microsoft.Win32.Registry.ClassesRoot.CreateSubKey("Excel.Application\CurVer").SetValue("", "Excel.Application.14")
        Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.Desktop))
        Dim shown As IAsyncResult = app.Begin(Sub() app.Form.ImportToolToolStripMenuItem.PerformClick())
        Dim import As ImportExcel = app.WaitFor(Of ImportExcel)()
        Dim cards As String = Path.Combine(AppHost.Data, "cards.xlsx"), departments As String = Path.Combine(AppHost.Data, "departments.xlsx")

        Dim clicked As IAsyncResult = app.Begin(Sub() AppHost.Click(import.lnklbl_sample))
        app.ChooseFile(cards, "Save")
        Assert.StartsWith("Sample Card Data file format has been saved successfully", app.Answer("No"))
        app.Finish(clicked)
        Dim texts As String = WorkbookTexts(cards)
        Assert.Contains("Card No #[Max 10]", texts)
        Assert.Contains("Pin Card No [Max 4]", texts)
        Assert.Contains("Card User Name", texts)

        clicked = app.Begin(Sub() AppHost.Click(import.LinkLabel1))
        app.ChooseFile(departments, "Save")
        Assert.StartsWith("Sample Department Data file format has been saved successfully", app.Answer("No"))
        app.Finish(clicked)
        Assert.Contains("Department Description [Max 50]", WorkbookTexts(departments))
        app.Ui(Sub() import.Close())
        app.Finish(shown)
    End Sub

    ' The rows loaded into the grid are imported as cards, their departments created and
    ' linked; the department import adds the departments that are new.
    <Fact>
    Public Sub CardsAndDepartmentsAreImported()
        app.Sql("DELETE FROM Departmenttbl")
        Dim shown As IAsyncResult = app.Begin(Sub() app.Form.ImportToolToolStripMenuItem.PerformClick())
        Dim import As ImportExcel = app.WaitFor(Of ImportExcel)()
        ' What LoadCardData does once the sheet is read (OleDb can't read it here).
        Dim load As Action(Of DataGridView, String()()) =
            Sub(grid, rows)
                Dim sheet As New DataTable
                For c As Integer = 1 To rows(0).Length
                    sheet.Columns.Add("F" & c)
                Next
                For Each r As String() In rows
                    sheet.Rows.Add(r)
                Next
                Dim ds As New DataSet
                ds.Tables.Add(sheet)
                GetType(ImportExcel).GetField("ds", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(import, ds)
                grid.DataSource = sheet
            End Sub
        app.Ui(Sub()
                   import.TabControl1.SelectedIndex = 0
                   load(import.DataGridView_ImportData, {({"123", "Anna Lim", "S1", "Finance", "5", "Acme", "880101", "Remark", "anna@example.com", "True", "2", "1234"}),
                                                         ({"124", "Bob Tan", "S2", "Finance", "3", "Acme", "", "", "", "no", "1", ""})})
               End Sub)
        Assert.Equal({"Total 2 records has been imported successfully.!"}, app.Press(import.btnImportData))
        Dim finance As Object = app.Sql("SELECT DepartmenID FROM Departmenttbl WHERE DepartmentDescription = 'Finance'")
        Dim anna As DataRow = app.Rows("SELECT * FROM CardDB WHERE CardNo = '0000000123'").Rows(0)
        Assert.Equal({"Anna Lim", "S1", "05", "Acme", "anna@example.com", "1", "02", "1234", finance.ToString()},
                     {anna("Name"), anna("Region"), anna("AccessLevel"), anna("CardDB_09"), anna("CardDB_07"), anna("Status"), anna("CardDB_01"), anna("PinCardNo"), anna("DepartmentID_").ToString()})
        Assert.Equal({"1", "0000"}, app.Rows("SELECT Status, PinCardNo FROM CardDB WHERE CardNo = '0000000124'").Rows(0).ItemArray.Select(Function(v) v.ToString()).ToArray())

        app.Ui(Sub()
                   import.TabControl1.SelectedIndex = 1
                   load(import.DataGridView_ImportDataDepartment, {({"7", "HR", "Human Resources"}), ({"8", "FIN", "Finance"})})
               End Sub)
        Assert.Equal({"Total 2 records has been imported successfully.!"}, app.Press(import.btnImportData))
        Assert.Equal({"Finance|Finance", "HR|Human Resources"}, app.Rows("SELECT DepartmentCode, DepartmentDescription FROM Departmenttbl ORDER BY DepartmentCode").Rows.Cast(Of DataRow)().Select(Function(r) r(0) & "|" & r(1)).ToArray())
        app.Ui(Sub() import.Close())
        app.Finish(shown)
    End Sub

    ' The Internal Test menu's auto inserts write events, the record count shows them, and
    ' Clear Table Transaction deletes them after confirmation.
    <Fact>
    Public Sub TesterAndInternalTestMenus()
        Assert.Equal({"finish"}, app.Run(Sub() app.Form.AutoInsertEventToolStripMenuItem.PerformClick()))
        Assert.Equal({"finish"}, app.Run(Sub() app.Form.AutoInsertAlarmEventToolStripMenuItem.PerformClick()))
        Assert.Equal({"Total Transaction Record : 14"}, app.Run(Sub() app.Form.ShowRecordCountToolStripMenuItem.PerformClick()))
        Assert.Equal(3, CInt(app.Sql("SELECT COUNT(*) FROM tblTransaction WHERE TrCode = 'C%'")))
        Assert.Equal({"Are you sure to reset or delete all the transaction data ? "}, app.Run(Sub() app.Form.ClearTableTransactionToolStripMenuItem.PerformClick(), "No"))
        Assert.Equal({"Are you sure to reset or delete all the transaction data ? ", "14 record deleted !"}, app.Run(Sub() app.Form.ClearTableTransactionToolStripMenuItem.PerformClick(), "Yes", "OK"))
        Assert.Equal({"Total Transaction Record : 0"}, app.Run(Sub() app.Form.ShowRecordCountToolStripMenuItem.PerformClick()))
    End Sub

    ' Insert Visitor DB adds one test visitor per card number of the range.
    <Fact>
    Public Sub InsertVisitorDB()
        Dim shown As IAsyncResult = app.Begin(Sub() app.Form.InsertVisitorDBToolStripMenuItem.PerformClick())
        Dim visitors As frmInsertVisitor = app.WaitFor(Of frmInsertVisitor)()
        app.Ui(Sub()
                   visitors.txtFrom.Text = "5"
                   visitors.txtTo.Text = "7"
               End Sub)
        Assert.Equal({"Done"}, app.Press(visitors.Button1))
        Assert.Equal({"0000000005|Name test 5", "0000000006|Name test 6", "0000000007|Name test 7"}, app.Rows("SELECT CardNo, Name FROM VisitorDetails ORDER BY CardNo").Rows.Cast(Of DataRow)().Select(Function(r) r(0) & "|" & r(1)).ToArray())
        app.Ui(Sub() visitors.Close())
        app.Finish(shown)
    End Sub

    ' Card Audit asks the door's controller for each card of the door's access levels and
    ' compares its time zone with the database's.
    <Fact>
    Public Sub CardAuditComparesTheControllersCards()
        app.Prepare({"Audit Door", "127.0.0.16", "00-0A-00-00-00-16"})
        app.Sql("DELETE FROM AccessNoTmptbl")
        app.Sql("INSERT INTO AccessNoTmptbl(AccessNoCardDBTmp, AccessControllerTmp, TZNo) VALUES ('01', 'Audit Door', '3'), ('02', 'Audit Door', '4'), ('03', 'Audit Door', '0')")
        app.Sql("INSERT INTO CardDB(CardNo, NAME, AccessLevel) VALUES ('0000000123', 'A', '01'), ('0000000124', 'B', '02'), ('0000000125', 'C', '02'), ('0000000126', 'D', '03')")
        Dim cards As String = Path.Combine(AppHost.Data, "cards.txt")
        File.WriteAllLines(cards, {"123 3", "124 9"})
        Dim lines As New List(Of String)
        Dim device As Process = AppHost.ListenController("127.0.0.16", lines, cards)
        Try
            Dim shown As IAsyncResult = app.Begin(Sub() app.Form.CardAuditToolStripMenuItem.PerformClick())
            Dim audit As DBCardAudit = app.WaitFor(Of DBCardAudit)()
            Assert.Equal("Audit Door", app.Ui(Function() audit.cboController.Text))
            Assert.Empty(app.Press(audit.Button1))
            ' A card the controller doesn't return is abnormal, even where the database's TZ is 0.
            Assert.Equal({"0000000123|01|3|3|False", "0000000124|02|4|9|True", "0000000125|02|4|Fail Upload|True", "0000000126|03|0|Fail Upload|True"},
                         app.Ui(Function() audit.ListView1.Items.Cast(Of ListViewItem)().Select(Function(i) String.Join("|", AppHost.Texts(i)) & "|" & (i.ForeColor = Color.Red)).OrderBy(Function(t) t).ToArray()))
            ' lblNormal stands beside "Card Abnormal :", lblAbnormal beside "Card Ok :".
            Assert.Equal({"4", "3", "1"}, app.Ui(Function() {audit.lbltotalcard.Text, audit.lblNormal.Text, audit.lblAbnormal.Text}))
            app.Ui(Sub() audit.Close())
            app.Finish(shown)
        Finally
            AppHost.Stop(device)
        End Try
    End Sub

    ' The Backup form backs the database up through SQL-DMO into the chosen folder.
    <Fact>
    Public Sub BackupFormBacksUpThroughSqlDmo()
        Dim folder As String = Path.Combine(AppHost.Data, "dmo")
        Dim shown As IAsyncResult = app.Begin(Sub() app.Form.BackupToolStripMenuItem.PerformClick())
        Dim backup As FrmBackup = app.WaitFor(Of FrmBackup)()
        Assert.Equal({".\SQLEXPRESS", "sa"}, app.Ui(Function() {backup.txtInstance2.Text, backup.txtLoginID2.Text}))
        Assert.Equal({"Connect Successfull ! "}, app.Press(backup.Button5))
        app.Ui(Sub() backup.txtLocation.Text = folder)
        Dim clicked As IAsyncResult = app.Begin(Sub() backup.Button2.PerformClick())
        Assert.Equal("Backup Completed Sucessfully", app.Answer())
        app.Finish(clicked)
        Assert.True(New FileInfo(Path.Combine(folder, "DataDB")).Length > 0)
        Assert.False(app.Ui(Function() backup.PB1.Visible))
        ' Save keeps the login for the backup, and the form opens on it again.
        Try
            app.Ui(Sub() backup.txtLoginID2.Text = "backup")
            app.Press(backup.Button3)
            app.Finish(shown)
            shown = app.Begin(Sub() app.Form.BackupToolStripMenuItem.PerformClick())
            backup = app.WaitFor(Of FrmBackup)()
            Assert.Equal({"backup", "backup"}, {app.Ui(Function() backup.txtLoginID2.Text), app.Settings.DASUser})
            app.Ui(Sub() backup.Close())
            app.Finish(shown)
        Finally
            app.ResetSettings()
        End Try
    End Sub

    ' About shows the product's name and version.
    <Fact>
    Public Sub AboutShowsNameAndVersion()
        app.Run(Sub() app.Form.AboutUsToolStripMenuItem.PerformClick())
        Dim about As FrmAboutUs = app.WaitFor(Of FrmAboutUs)()
        Assert.Equal(GetProductName() & vbNewLine & "Version " & GetProductVersion(), app.Ui(Function() about.lblProduct.Text))
        app.Ui(Sub() about.btnOk.PerformClick())
        Assert.False(app.Ui(Function() about.Visible))
    End Sub
End Class
