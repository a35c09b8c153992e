// Stand-in for Excel's cell formats (Microsoft.Office.Interop.Excel): a Range's borders, font, fill, alignment,
// orientation, merged area, row heights and column widths, hidden rows and columns and displayed text, read from
// the ClosedXML cells and given back with Excel's constants. A format of several cells is read from the first.
using System;
using System.Collections;
using System.Collections.Generic;
using ClosedXML.Excel;

namespace Microsoft.Office.Interop.Excel
{
    /// <summary>
    /// Turns ClosedXML style values into Excel's numeric constants so that code written for Excel's
    /// formatting properties gets the same answers here. Each property reads the style directly or
    /// wraps it in a new Font, Interior, Borders or Border view when asked. A Border collects one
    /// style per cell along the chosen edge and answers only when all of them agree.
    /// </summary>
    public enum Constants { xlCenter = -4108, xlLeft = -4131, xlRight = -4152, xlTop = -4160, xlBottom = -4107, xlGeneral = 1, xlJustify = -4130, xlDistributed = -4117 }
    public enum XlOrientation { xlDownward = -4170, xlHorizontal = -4128, xlUpward = -4171, xlVertical = -4166 }
    public enum XlBordersIndex { xlEdgeLeft = 7, xlEdgeTop = 8, xlEdgeBottom = 9, xlEdgeRight = 10 }
    public enum XlBorderWeight { xlHairline = 1, xlThin = 2, xlMedium = -4138, xlThick = 4 }
    public enum XlLineStyle { xlContinuous = 1, xlDash = -4115, xlDashDot = 4, xlDashDotDot = 5, xlDot = -4118, xlDouble = -4119, xlSlantDashDot = 13, xlLineStyleNone = -4142 }
    public enum XlUnderlineStyle { xlUnderlineStyleNone = -4142, xlUnderlineStyleSingle = 2, xlUnderlineStyleDouble = -4119, xlUnderlineStyleSingleAccounting = 4, xlUnderlineStyleDoubleAccounting = 5 }

    public partial class Range : IEnumerable
    {
        IXLCell First => Worksheet.ws.Cell(r1, c1);
        IXLStyle Style => First.Style;

        public int Row => r1;
        public int Column => c1;
        public Range EntireRow => new Range(Worksheet, r1, 1, rows, XLHelper.MaxColumnNumber, 1);
        public Range EntireColumn => new Range(Worksheet, 1, c1, XLHelper.MaxRowNumber, cols, 2);
        /// <summary>
        /// A range of plain cells reads its first row's hidden state here, while Excel answers this
        /// property only for whole rows or columns.
        /// </summary>
        public object Hidden => kind == 2 ? Worksheet.ws.Column(c1).IsHidden : Worksheet.ws.Row(r1).IsHidden;
        // Points: the rows' heights added up.
        public object Height { get { double h = 0; for (int r = r1; r < r1 + rows; r++) h += Worksheet.ws.Row(r).Height; return h; } }
        public object ColumnWidth => Worksheet.ws.Column(c1).Width;
        public object Text => First.GetFormattedString();
        public object WrapText => Style.Alignment.WrapText;
        public object MergeCells => First.IsMerged();
        public Range MergeArea => First.IsMerged() ? new Range(Worksheet, First.MergedRange().RangeAddress) : new Range(Worksheet, r1, c1, 1, 1);
        public Font Font => new Font(Style.Font);
        public Interior Interior => new Interior(Style.Fill);
        public Borders Borders => new Borders(this);

        public object HorizontalAlignment
        {
            get
            {
                switch (Style.Alignment.Horizontal)
                {
                    case XLAlignmentHorizontalValues.Left: return (int)Constants.xlLeft;
                    case XLAlignmentHorizontalValues.Center: return (int)Constants.xlCenter;
                    case XLAlignmentHorizontalValues.Right: return (int)Constants.xlRight;
                    case XLAlignmentHorizontalValues.Justify: return (int)Constants.xlJustify;
                    case XLAlignmentHorizontalValues.Distributed: return (int)Constants.xlDistributed;
                    case XLAlignmentHorizontalValues.Fill: return 5;
                    case XLAlignmentHorizontalValues.CenterContinuous: return 7;
                    default: return (int)Constants.xlGeneral;
                }
            }
        }
        public object VerticalAlignment
        {
            get
            {
                switch (Style.Alignment.Vertical)
                {
                    case XLAlignmentVerticalValues.Top: return (int)Constants.xlTop;
                    case XLAlignmentVerticalValues.Center: return (int)Constants.xlCenter;
                    case XLAlignmentVerticalValues.Justify: return (int)Constants.xlJustify;
                    case XLAlignmentVerticalValues.Distributed: return (int)Constants.xlDistributed;
                    default: return (int)Constants.xlBottom;
                }
            }
        }
        // The file's rotation: 0-90 up, 91-180 down (90 - value), 255 stacked letters.
        public object Orientation
        {
            get
            {
                int t = Style.Alignment.TextRotation;
                return t == 0 ? (int)XlOrientation.xlHorizontal : t == 255 ? (int)XlOrientation.xlVertical : t > 90 ? 90 - t : t;
            }
        }

        // Each cell of the range, across then down.
        public IEnumerator GetEnumerator()
        {
            for (int i = 0; i < rows; i++)
                for (int j = 0; j < cols; j++) yield return new Range(Worksheet, r1 + i, c1 + j, 1, 1);
        }

        internal IXLCell CellAt(int r, int c) => Worksheet.ws.Cell(r, c);
    }

    public class Font
    {
        readonly IXLFont f;
        internal Font(IXLFont f) { this.f = f; }
        public object Name => f.FontName;
        public object Size => f.FontSize;
        public object Bold => f.Bold;
        public object Italic => f.Italic;
        public object Underline
        {
            get
            {
                switch (f.Underline)
                {
                    case XLFontUnderlineValues.Single: return (int)XlUnderlineStyle.xlUnderlineStyleSingle;
                    case XLFontUnderlineValues.Double: return (int)XlUnderlineStyle.xlUnderlineStyleDouble;
                    case XLFontUnderlineValues.SingleAccounting: return (int)XlUnderlineStyle.xlUnderlineStyleSingleAccounting;
                    case XLFontUnderlineValues.DoubleAccounting: return (int)XlUnderlineStyle.xlUnderlineStyleDoubleAccounting;
                    default: return (int)XlUnderlineStyle.xlUnderlineStyleNone;
                }
            }
        }
    }

    public class Interior
    {
        readonly IXLFill fill;
        internal Interior(IXLFill fill) { this.fill = fill; }
        // Excel's BGR number; no fill reads as white (16777215).
        public object Color
        {
            get
            {
                // Theme and indexed colours read as white here, while Excel gives the number of
                // the colour it shows.
                if (fill.PatternType == XLFillPatternValues.None || !fill.BackgroundColor.HasValue || fill.BackgroundColor.ColorType != XLColorType.Color) return 16777215;
                var c = fill.BackgroundColor.Color;
                return c.R + c.G * 256 + c.B * 65536;
            }
        }
    }

    public class Borders
    {
        readonly Range range;
        internal Borders(Range range) { this.range = range; }
        public Border this[XlBordersIndex Index] => new Border(range, Index);
    }

    // An edge of a range: the same on every cell along it, else null (as Excel gives for mixed borders). A cell's
    // edge shows its neighbour's border when it has none of its own, as Excel draws it.
    public class Border
    {
        readonly List<XLBorderStyleValues> styles = new List<XLBorderStyleValues>();
        internal Border(Range r, XlBordersIndex edge)
        {
            bool rowEdge = edge == XlBordersIndex.xlEdgeTop || edge == XlBordersIndex.xlEdgeBottom;
            int n = rowEdge ? r.cols : r.rows;
            for (int k = 0; k < n; k++)
            {
                int row = edge == XlBordersIndex.xlEdgeTop ? r.r1 : edge == XlBordersIndex.xlEdgeBottom ? r.r1 + r.rows - 1 : r.r1 + k;
                int col = edge == XlBordersIndex.xlEdgeLeft ? r.c1 : edge == XlBordersIndex.xlEdgeRight ? r.c1 + r.cols - 1 : r.c1 + k;
                var b = r.CellAt(row, col).Style.Border;
                var s = edge == XlBordersIndex.xlEdgeTop ? b.TopBorder : edge == XlBordersIndex.xlEdgeBottom ? b.BottomBorder : edge == XlBordersIndex.xlEdgeLeft ? b.LeftBorder : b.RightBorder;
                int nr = row + (edge == XlBordersIndex.xlEdgeTop ? -1 : edge == XlBordersIndex.xlEdgeBottom ? 1 : 0);
                int nc = col + (edge == XlBordersIndex.xlEdgeLeft ? -1 : edge == XlBordersIndex.xlEdgeRight ? 1 : 0);
                if (s == XLBorderStyleValues.None && nr >= 1 && nc >= 1)
                {
                    var nb = r.CellAt(nr, nc).Style.Border;
                    s = edge == XlBordersIndex.xlEdgeTop ? nb.BottomBorder : edge == XlBordersIndex.xlEdgeBottom ? nb.TopBorder : edge == XlBordersIndex.xlEdgeLeft ? nb.RightBorder : nb.LeftBorder;
                }
                styles.Add(s);
            }
        }
        bool Same => styles.TrueForAll(s => s == styles[0]);

        public object LineStyle
        {
            get
            {
                if (!Same) return null;
                switch (styles[0])
                {
                    case XLBorderStyleValues.None: return (int)XlLineStyle.xlLineStyleNone;
                    case XLBorderStyleValues.Dashed: case XLBorderStyleValues.MediumDashed: return (int)XlLineStyle.xlDash;
                    case XLBorderStyleValues.Dotted: return (int)XlLineStyle.xlDot;
                    case XLBorderStyleValues.Double: return (int)XlLineStyle.xlDouble;
                    case XLBorderStyleValues.DashDot: case XLBorderStyleValues.MediumDashDot: return (int)XlLineStyle.xlDashDot;
                    case XLBorderStyleValues.DashDotDot: case XLBorderStyleValues.MediumDashDotDot: return (int)XlLineStyle.xlDashDotDot;
                    case XLBorderStyleValues.SlantDashDot: return (int)XlLineStyle.xlSlantDashDot;
                    default: return (int)XlLineStyle.xlContinuous;
                }
            }
        }
        public object Weight
        {
            get
            {
                if (!Same) return null;
                switch (styles[0])
                {
                    case XLBorderStyleValues.Hair: return (int)XlBorderWeight.xlHairline;
                    case XLBorderStyleValues.Medium: case XLBorderStyleValues.MediumDashed: case XLBorderStyleValues.MediumDashDot:
                    case XLBorderStyleValues.MediumDashDotDot: case XLBorderStyleValues.SlantDashDot: return (int)XlBorderWeight.xlMedium;
                    case XLBorderStyleValues.Thick: case XLBorderStyleValues.Double: return (int)XlBorderWeight.xlThick;
                    default: return (int)XlBorderWeight.xlThin;
                }
            }
        }
    }
}
