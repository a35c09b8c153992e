// Stand-in for Excel's Worksheet and Range (Microsoft.Office.Interop.Excel) over a ClosedXML sheet.
// Values read as Excel gives them: one cell as a value, several as an object(,) with lower bounds 1.
using System;
using System.Reflection;
using System.Runtime.InteropServices;
using ClosedXML.Excel;

namespace Microsoft.Office.Interop.Excel
{
    public partial class Worksheet
    {
        internal readonly Workbook wb;
        internal readonly IXLWorksheet ws;
        internal Worksheet(Workbook wb, IXLWorksheet ws) { this.wb = wb; this.ws = ws; }

        public string Name { get => ws.Name; set { ws.Name = value; wb.changed = true; } }
        public int Index => ws.Position;
        public Range Cells => new Range(this, 1, 1, XLHelper.MaxRowNumber, XLHelper.MaxColumnNumber);
        public Range Columns => new Range(this, 1, 1, XLHelper.MaxRowNumber, XLHelper.MaxColumnNumber, 2);
        // Excel gives $A$1 for a sheet with nothing in it.
        public Range UsedRange => new Range(this, (ws.RangeUsed() ?? ws.Range("A1")).RangeAddress);

        // An address ("A2", "$A$1:$H$9", "=Sheet1!$A$1:$B$2"), a defined name, or a Range; with
        // Cell2, the block from one to the other.
        public Range Range(object Cell1, object Cell2 = null)
        {
            Range a = At(Cell1), b = Range_.Given(Cell2) ? At(Cell2) : a;
            int r = Math.Min(a.r1, b.r1), c = Math.Min(a.c1, b.c1);
            return new Range(this, r, c, Math.Max(a.r1 + a.rows, b.r1 + b.rows) - r, Math.Max(a.c1 + a.cols, b.c1 + b.cols) - c);
        }

        Range At(object cell)
        {
            if (cell is Range given) return given;
            string s = ((string)cell).TrimStart('=');
            int bang = s.LastIndexOf('!');
            if (bang < 0) return new Range(this, ws.Range(s).RangeAddress);
            Worksheet other = wb.Worksheets[s.Substring(0, bang).Trim('\'')];
            return new Range(other, other.ws.Range(s.Substring(bang + 1)).RangeAddress);
        }
    }

    internal static class Range_
    {
        internal static bool Given(object o) => o != null && !(o is Missing);
    }

    public partial class Range
    {
        internal readonly int r1, c1, rows, cols, kind;   // kind: 0 cells, 1 rows, 2 columns

        internal Range(Worksheet sheet, IXLRangeAddress a)
            : this(sheet, a.FirstAddress.RowNumber, a.FirstAddress.ColumnNumber,
                   a.LastAddress.RowNumber - a.FirstAddress.RowNumber + 1, a.LastAddress.ColumnNumber - a.FirstAddress.ColumnNumber + 1) { }

        internal Range(Worksheet sheet, int r1, int c1, int rows, int cols, int kind = 0)
        {
            // Excel's "Application-defined or object-defined error" for a range off the sheet or empty.
            if (r1 < 1 || c1 < 1 || rows < 1 || cols < 1 || r1 + rows - 1 > XLHelper.MaxRowNumber || c1 + cols - 1 > XLHelper.MaxColumnNumber)
                throw new COMException("Exception from HRESULT: 0x800A03EC", unchecked((int)0x800A03EC));
            Worksheet = sheet; this.r1 = r1; this.c1 = c1; this.rows = rows; this.cols = cols; this.kind = kind;
        }

        public Worksheet Worksheet { get; }
        public Range Cells => new Range(Worksheet, r1, c1, rows, cols);
        public Range Rows => new Range(Worksheet, r1, c1, rows, cols, 1);
        public Range Columns => new Range(Worksheet, r1, c1, rows, cols, 2);
        public int Count => kind == 1 ? rows : kind == 2 ? cols : rows * cols;

        public Range Resize(object RowSize = null, object ColumnSize = null) =>
            new Range(Worksheet, r1, c1, Range_.Given(RowSize) ? Convert.ToInt32(RowSize) : rows, Range_.Given(ColumnSize) ? Convert.ToInt32(ColumnSize) : cols);

        // Cells(row, column) counted from this range's top left cell (column may be a letter);
        // with one index: the n-th row, column or cell (across, then down).
        public Range this[object RowIndex, object ColumnIndex = null]
        {
            get
            {
                int i = Convert.ToInt32(RowIndex);
                if (Range_.Given(ColumnIndex))
                {
                    int j = ColumnIndex is string l ? XLHelper.GetColumnNumberFromLetter(l) : Convert.ToInt32(ColumnIndex);
                    return new Range(Worksheet, r1 + i - 1, c1 + j - 1, 1, 1);
                }
                if (kind == 1) return new Range(Worksheet, r1 + i - 1, c1, 1, cols);
                if (kind == 2) return new Range(Worksheet, r1, c1 + i - 1, rows, 1);
                return new Range(Worksheet, r1 + (i - 1) / cols, c1 + (i - 1) % cols, 1, 1);
            }
        }

        public object Value { get => Get(true); set => Set(value); }
        // As Value, but dates come as their serial numbers.
        public object Value2 { get => Get(false); set => Set(value); }

        object Get(bool dates)
        {
            if (rows == 1 && cols == 1) return Read(r1, c1, dates);
            Array a = Array.CreateInstance(typeof(object), new[] { rows, cols }, new[] { 1, 1 });
            for (int i = 0; i < rows; i++)
                for (int j = 0; j < cols; j++) a.SetValue(Read(r1 + i, c1 + j, dates), i + 1, j + 1);
            return a;
        }

        object Read(int r, int c, bool dates)
        {
            IXLCell cell = Worksheet.ws.Cell(r, c);
            if (cell.IsEmpty()) return null;
            object v = cell.Value;
            if (v is DateTime d) return dates ? (object)d : d.ToOADate();
            if (v is TimeSpan t) return t.TotalDays;
            return v;
        }

        // A value fills every cell; an array is laid from the top left (a 1-D array as one row,
        // an array of one row or column repeats), and cells past its end get #N/A, as in Excel.
        void Set(object value)
        {
            Worksheet.wb.changed = true;
            Array a = value as Array;
            int n0 = a == null ? 1 : a.Rank == 1 ? 1 : a.GetLength(0), n1 = a == null ? 1 : a.GetLength(a.Rank - 1);
            for (int i = 0; i < rows; i++)
                for (int j = 0; j < cols; j++)
                {
                    IXLCell cell = Worksheet.ws.Cell(r1 + i, c1 + j);
                    int ii = n0 == 1 ? 0 : i, jj = n1 == 1 ? 0 : j;
                    if (ii >= n0 || jj >= n1) { cell.FormulaA1 = "NA()"; continue; }
                    object v = a == null ? value : a.Rank == 1 ? a.GetValue(a.GetLowerBound(0) + jj) : a.GetValue(a.GetLowerBound(0) + ii, a.GetLowerBound(1) + jj);
                    if (v == null || v is DBNull || v as string == "") cell.Clear(XLClearOptions.Contents);
                    else cell.Value = v;
                }
        }
    }
}
