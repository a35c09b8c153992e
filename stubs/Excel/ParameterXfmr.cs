// Stand-in for the Excel members the Parameter Transformer (003) calls (Microsoft.Office.Interop.Excel):
// Worksheet's default property (a range), Range.ClearContents and Validation (in-cell drop-down lists),
// Names.Add, Name.Delete, ListObjects (tables) and the XlDV* enumerations, over the ClosedXML workbook.
using System;
using System.Collections;
using System.Linq;
using ClosedXML.Excel;

namespace Microsoft.Office.Interop.Excel
{
    /// <summary>
    /// Backs data validation, defined names and tables with ClosedXML objects, and marks the
    /// workbook changed on writes such as clearing, naming and resizing.
    /// </summary>
    public enum XlDVType { xlValidateInputOnly = 0, xlValidateWholeNumber = 1, xlValidateDecimal = 2, xlValidateList = 3 }
    public enum XlDVAlertStyle { xlValidAlertStop = 1, xlValidAlertWarning = 2, xlValidAlertInformation = 3 }
    public enum XlFormatConditionOperator { xlBetween = 1 }

    public partial class Worksheet
    {
        // mExcelWorksheet("A7", Missing) is the sheet's Range.
        public Range this[object Cell1, object Cell2 = null] => Range(Cell1, Cell2);
        public ListObjects ListObjects => new ListObjects(this);
    }

    public partial class Range
    {
        IXLRange XL => Worksheet.ws.Range(r1, c1, r1 + rows - 1, c1 + cols - 1);
        public void ClearContents() { Worksheet.wb.changed = true; XL.Clear(XLClearOptions.Contents); }
        public Validation Validation => new Validation(this);
        internal IXLRange XLRange => XL;
    }

    // The cells' data validation (a list rule); the settings apply as they are set.
    public class Validation
    {
        readonly Range range;
        internal Validation(Range range) { this.range = range; }
        IXLDataValidation Rule => range.XLRange.SetDataValidation();
        public void Delete() { range.XLRange.Clear(XLClearOptions.DataValidation); }
        /// <summary>
        /// Only a list rule is built here: Operator and Formula2 are ignored, and Formula1 is
        /// always quoted as a literal list, while Excel also builds whole-number and decimal rules
        /// and reads a Formula1 starting with = as a reference.
        /// </summary>
        public void Add(object Type, object AlertStyle = null, object Operator = null, object Formula1 = null, object Formula2 = null)
        {
            range.Worksheet.wb.changed = true;
            IXLDataValidation v = Rule;
            if (Convert.ToInt32(Type) == (int)XlDVType.xlValidateList) v.List("\"" + Convert.ToString(Formula1) + "\"", true);
            if (AlertStyle is XlDVAlertStyle s) v.ErrorStyle = s == XlDVAlertStyle.xlValidAlertStop ? XLErrorStyle.Stop : s == XlDVAlertStyle.xlValidAlertWarning ? XLErrorStyle.Warning : XLErrorStyle.Information;
        }
        public bool IgnoreBlank { get => Rule.IgnoreBlanks; set => Rule.IgnoreBlanks = value; }
        public bool InCellDropdown { get => Rule.InCellDropdown; set => Rule.InCellDropdown = value; }
        public string InputTitle { get => Rule.InputTitle; set => Rule.InputTitle = value; }
        public string ErrorTitle { get => Rule.ErrorTitle; set => Rule.ErrorTitle = value; }
        public string InputMessage { get => Rule.InputMessage; set => Rule.InputMessage = value; }
        public string ErrorMessage { get => Rule.ErrorMessage; set => Rule.ErrorMessage = value; }
        public bool ShowInput { get => Rule.ShowInputMessage; set => Rule.ShowInputMessage = value; }
        public bool ShowError { get => Rule.ShowErrorMessage; set => Rule.ShowErrorMessage = value; }
    }

    public partial class Names
    {
        public Name Add(object Name = null, object RefersTo = null, object Visible = null)
        {
            wb.changed = true;
            if (RefersTo is Range r) wb.xl.NamedRanges.Add((string)Name, r.XLRange);
            else wb.xl.NamedRanges.Add((string)Name, Convert.ToString(RefersTo).TrimStart('='));
            return this[(string)Name];
        }
    }

    public partial interface Name { void Delete(); }

    public partial class DefinedName
    {
        public void Delete()
        {
            wb.changed = true;
            int bang = Name.IndexOf('!');
            if (bang < 0) wb.xl.NamedRanges.Delete(Name);
            else wb.xl.Worksheet(Name.Substring(0, bang)).NamedRanges.Delete(Name.Substring(bang + 1));
        }
    }

    public class ListObjects : IEnumerable
    {
        readonly Worksheet sheet;
        internal ListObjects(Worksheet sheet) { this.sheet = sheet; }
        public IEnumerator GetEnumerator() => sheet.ws.Tables.Select(t => new ListObject(sheet, t)).ToList().GetEnumerator();
    }

    // A table on the sheet.
    public class ListObject
    {
        readonly Worksheet sheet;
        readonly IXLTable table;
        internal ListObject(Worksheet sheet, IXLTable table) { this.sheet = sheet; this.table = table; }
        public string Name => table.Name;
        public void Resize(Range Range) { sheet.wb.changed = true; table.Resize(Range.XLRange); }
    }
}
