// Stand-in for the Excel members Project Setup calls (Microsoft.Office.Interop.Excel): activating a sheet,
// selecting, clearing and deleting ranges, and Application.Goto. The active sheet and selected cell are kept
// in the workbook (Excel shows them when the file is opened).
using ClosedXML.Excel;

namespace Microsoft.Office.Interop.Excel
{
    public partial class Worksheet
    {
        public void Activate() { foreach (var s in ws.Workbook.Worksheets) s.TabSelected = false; ws.SetTabActive(); ws.TabSelected = true; }
    }

    public partial class Range
    {
        IXLRange X => Worksheet.ws.Range(r1, c1, r1 + rows - 1, c1 + cols - 1);
        public object Select() { Worksheet.Activate(); X.FirstCell().SetActive(); return true; }
        public object Clear() { X.Clear(); Worksheet.wb.changed = true; return true; }
        // Whole rows go; other cells are deleted with the cells below moving up, as Excel does by default.
        public object Delete(object Shift = null)
        {
            if (kind == 1) Worksheet.ws.Rows(r1, r1 + rows - 1).Delete(); else X.Delete(XLShiftDeletedCells.ShiftCellsUp);
            Worksheet.wb.changed = true;
            return true;
        }
    }

    public partial class Application
    {
        public void Goto(object Reference = null, object Scroll = null) { if (Reference is Range r) r.Select(); }
    }
}
