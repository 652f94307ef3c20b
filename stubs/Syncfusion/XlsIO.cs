// Stand-in for Syncfusion.XlsIO: workbooks of sheets with cell values and pictures, saved as real .xls files (written with NPOI).
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using NPOI.HSSF.UserModel;
using NPOI.SS.UserModel;

namespace Syncfusion.XlsIO
{
    public enum ExcelSaveType { SaveAsXLS }

    public static class ExcelUtils
    {
        /// <summary>A new workbook with the given number of empty sheets.</summary>
        public static IWorkbook CreateWorkbook(int sheetCount)
        {
            var book = new Workbook();
            for (int i = 1; i <= sheetCount; i++) book.Worksheets.Create("Sheet" + i);
            return book;
        }
    }

    public interface IWorkbook
    {
        IWorksheets Worksheets { get; }
        void SaveAs(string fileName, ExcelSaveType saveType);
        void Close();
        event EventHandler OnFileSaved;
    }

    public interface IWorksheets
    {
        IWorksheet Create(string name);
        void Remove(int index);
        int Count { get; }
        IWorksheet this[int index] { get; }
    }

    public interface IWorksheet
    {
        string Name { get; }
        IRange this[int row, int column] { get; }
        IRange Range(int row, int column);
        IRange Range(int row, int column, int lastRow, int lastColumn);
        IRange[] Columns { get; }
        IRange UsedRange { get; }
        int FirstVisibleRow { get; }
        int FirstVisibleColumn { get; }
        IPictures Pictures { get; }
        void ImportArray(Array array, int firstRow, int firstColumn, bool isVertical);
        void AutofitColumn(int column);
    }

    public interface IRange
    {
        object Value2 { get; set; }
        string Text { get; }
        int Row { get; }
        int Column { get; }
        int LastRow { get; }
        void AutofitColumns();
    }

    public interface IPictures
    {
        void AddPicture(int topRow, int leftColumn, int bottomRow, int rightColumn, Image image);
    }

    class Workbook : IWorkbook, IWorksheets
    {
        internal readonly HSSFWorkbook book = new HSSFWorkbook();
        readonly List<Worksheet> sheets = new List<Worksheet>();
        public event EventHandler OnFileSaved;
        public IWorksheets Worksheets { get { return this; } }
        public int Count { get { return sheets.Count; } }
        public IWorksheet this[int index] { get { return sheets[index]; } }
        public IWorksheet Create(string name)
        {
            var s = new Worksheet(this, (HSSFSheet)book.CreateSheet(name));
            sheets.Add(s);
            return s;
        }
        public void Remove(int index) { book.RemoveSheetAt(index); sheets.RemoveAt(index); }
        public void SaveAs(string fileName, ExcelSaveType saveType)
        {
            using (var f = new FileStream(fileName, FileMode.Create, FileAccess.Write)) book.Write(f);
            if (OnFileSaved != null) OnFileSaved(this, EventArgs.Empty);
        }
        public void Close() { book.Close(); }
    }

    class Worksheet : IWorksheet, IPictures
    {
        readonly Workbook owner;
        internal readonly HSSFSheet sheet;
        HSSFPatriarch drawing;
        internal Worksheet(Workbook owner, HSSFSheet sheet) { this.owner = owner; this.sheet = sheet; }

        public string Name { get { return sheet.SheetName; } }
        public IRange this[int row, int column] { get { return new Range(this, row, column, row, column); } }
        public IRange Range(int row, int column) { return new Range(this, row, column, row, column); }
        public IRange Range(int row, int column, int lastRow, int lastColumn) { return new Range(this, row, column, lastRow, lastColumn); }
        public int FirstVisibleRow { get { return 1; } }
        public int FirstVisibleColumn { get { return 1; } }
        public IPictures Pictures { get { return this; } }

        /// <summary>One range per used column, from the first to the last column holding a cell.</summary>
        public IRange[] Columns
        {
            get
            {
                int last = 0;
                for (int r = sheet.FirstRowNum; r <= sheet.LastRowNum; r++) { var row = sheet.GetRow(r); if (row != null) last = Math.Max(last, row.LastCellNum); }
                var cols = new IRange[last];
                for (int c = 0; c < last; c++) cols[c] = new Range(this, 1, c + 1, sheet.LastRowNum + 1, c + 1);
                return cols;
            }
        }

        /// <summary>From the first to the last row holding a cell (row 1 of an empty sheet), over the used columns.</summary>
        public IRange UsedRange { get { return new Range(this, sheet.FirstRowNum + 1, 1, sheet.LastRowNum + 1, Math.Max(1, Columns.Length)); } }

        internal ICell Cell(int row, int column, bool create)
        {
            var r = sheet.GetRow(row - 1);
            if (r == null) { if (!create) return null; r = sheet.CreateRow(row - 1); }
            var c = r.GetCell(column - 1);
            if (c == null && create) c = r.CreateCell(column - 1);
            return c;
        }

        public void ImportArray(Array array, int firstRow, int firstColumn, bool isVertical)
        {
            for (int i = 0; i < array.Length; i++)
                Range(firstRow + (isVertical ? i : 0), firstColumn + (isVertical ? 0 : i)).Value2 = array.GetValue(i);
        }

        public void AutofitColumn(int column) { sheet.AutoSizeColumn(column - 1); }

        /// <summary>The image as a PNG over the cells from the top left to the bottom right one.</summary>
        public void AddPicture(int topRow, int leftColumn, int bottomRow, int rightColumn, Image image)
        {
            byte[] png;
            using (var bmp = new Bitmap(Math.Max(1, image.Width), Math.Max(1, image.Height)))
            {
                using (var g = Graphics.FromImage(bmp)) { g.Clear(Color.White); g.DrawImage(image, 0, 0, bmp.Width, bmp.Height); }
                using (var ms = new MemoryStream()) { bmp.Save(ms, ImageFormat.Png); png = ms.ToArray(); }
            }
            int index = owner.book.AddPicture(png, PictureType.PNG);
            if (drawing == null) drawing = (HSSFPatriarch)sheet.CreateDrawingPatriarch();
            var anchor = new HSSFClientAnchor(0, 0, 0, 0, leftColumn - 1, topRow - 1, rightColumn, bottomRow);
            drawing.CreatePicture(anchor, index);
        }
    }

    class Range : IRange
    {
        readonly Worksheet ws;
        readonly int top, left, bottom, right;
        internal Range(Worksheet ws, int top, int left, int bottom, int right) { this.ws = ws; this.top = top; this.left = left; this.bottom = bottom; this.right = right; }
        public int Row { get { return top; } }
        public int Column { get { return left; } }
        public int LastRow { get { return bottom; } }

        /// <summary>Numbers, dates and booleans are kept as such, anything else as text.</summary>
        public object Value2
        {
            get
            {
                var c = ws.Cell(top, left, false);
                if (c == null) return null;
                switch (c.CellType)
                {
                    case CellType.Numeric: return c.NumericCellValue;
                    case CellType.Boolean: return c.BooleanCellValue;
                    case CellType.Blank: return null;
                    default: return c.StringCellValue;
                }
            }
            // Only the top-left cell of the range is written in this stub, even when the range
            // spans several cells, unlike Syncfusion XlsIO, which gives every cell in the range
            // the assigned value.
            set
            {
                var c = ws.Cell(top, left, true);
                if (value == null || value is DBNull) c.SetCellType(CellType.Blank);
                else if (value is bool) c.SetCellValue((bool)value);
                else if (value is DateTime) c.SetCellValue(((DateTime)value).ToOADate());
                else if (value is double || value is float || value is int || value is long || value is short || value is decimal || value is byte) c.SetCellValue(Convert.ToDouble(value));
                else c.SetCellValue(Convert.ToString(value));
            }
        }
        public string Text { get { var v = Value2; return v == null ? "" : Convert.ToString(v); } }
        public void AutofitColumns() { for (int c = left; c <= right; c++) ws.AutofitColumn(c); }
    }
}
