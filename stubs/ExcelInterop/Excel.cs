// Stand-in for Excel's COM interop (Microsoft.Office.Interop.Excel), with only the members that
// TransactionServer's ImportExcel calls. The workbook is held and saved by the EPPlus package as
// a real .xlsx workbook; there is no Excel window, so Visible and Activate show nothing.
using System.Drawing;
using System.IO;
using OfficeOpenXml;
using OfficeOpenXml.Style;

namespace Microsoft.Office.Interop.Excel
{
    public enum XlSaveAsAccessMode { xlNoChange = 1, xlShared = 2, xlExclusive = 3 }

    public class ApplicationClass
    {
        public Workbooks Workbooks { get; } = new Workbooks();
        public bool Visible { get; set; }

        // The cells of the active sheet of the newest workbook.
        public Range Cells { get { return Workbooks.Last.ActiveSheet.Cells; } }

        // No Excel process runs beside this one, so there is nothing to end.
        public void Quit() { }
    }

    public class Workbooks
    {
        internal Workbook Last;

        public Workbook Add(object Template = null)
        {
            var package = new ExcelPackage();
            package.Workbook.Worksheets.Add("Sheet1");
            return Last = new Workbook(package);
        }

        public Workbook Open(string Filename)
        {
            return Last = new Workbook(new ExcelPackage(new FileInfo(Filename)));
        }
    }

    public class Workbook
    {
        private readonly ExcelPackage package;

        internal Workbook(ExcelPackage package) { this.package = package; }

        public Worksheet ActiveSheet { get { return new Worksheet(package.Workbook.Worksheets[1]); } }

        public void SaveAs(object Filename, object FileFormat = null, object Password = null, object WriteResPassword = null,
            object ReadOnlyRecommended = null, object CreateBackup = null, XlSaveAsAccessMode AccessMode = XlSaveAsAccessMode.xlNoChange)
        {
            package.SaveAs(new FileInfo(Filename.ToString()));
        }

        public void Activate() { }
    }

    public class Worksheet
    {
        private readonly ExcelWorksheet sheet;

        internal Worksheet(ExcelWorksheet sheet) { this.sheet = sheet; }

        public Range Cells { get { return new Range(sheet.Cells); } }
        public Range Columns { get { return new Range(sheet.Cells); } }
        public Range Range(object Cell1) { return new Range(sheet.Cells[Cell1.ToString()]); }
    }

    public class Range
    {
        private readonly ExcelRange cells;

        internal Range(ExcelRange cells) { this.cells = cells; }

        public object this[object RowIndex, object ColumnIndex]
        {
            get { return cells[System.Convert.ToInt32(RowIndex), System.Convert.ToInt32(ColumnIndex)].Value; }
            set { cells[System.Convert.ToInt32(RowIndex), System.Convert.ToInt32(ColumnIndex)].Value = value; }
        }

        public Font Font { get { return new Font(cells); } }
        public Interior Interior { get { return new Interior(cells); } }

        public void AutoFit()
        {
            if (cells.Worksheet.Dimension != null) cells.Worksheet.Cells[cells.Worksheet.Dimension.Address].AutoFitColumns();
        }
    }

    // Colours arrive as OLE colours (ColorTranslator.ToOle, VB's RGB).
    public class Font
    {
        private readonly ExcelRange cells;
        internal Font(ExcelRange cells) { this.cells = cells; }
        public object Color { set { cells.Style.Font.Color.SetColor(ColorTranslator.FromOle(System.Convert.ToInt32(value))); } }
    }

    public class Interior
    {
        private readonly ExcelRange cells;
        internal Interior(ExcelRange cells) { this.cells = cells; }
        public object Color
        {
            set
            {
                cells.Style.Fill.PatternType = ExcelFillStyle.Solid;
                cells.Style.Fill.BackgroundColor.SetColor(ColorTranslator.FromOle(System.Convert.ToInt32(value)));
            }
        }
    }
}
