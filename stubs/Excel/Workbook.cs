// Stand-in for Excel's Workbook, Windows/Window, Sheets, Names and Name
// (Microsoft.Office.Interop.Excel), kept in a ClosedXML workbook and saved as a real .xlsx file.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using ClosedXML.Excel;

namespace Microsoft.Office.Interop.Excel
{
    public class Workbook
    {
        internal readonly XLWorkbook xl;
        internal string path;     // null until saved to a file
        internal bool changed;    // set by writes, cleared by a save
        readonly Dictionary<IXLWorksheet, Worksheet> sheets = new Dictionary<IXLWorksheet, Worksheet>();

        internal Workbook(Application app, XLWorkbook xl, string path, string name)
        {
            Parent = app; this.xl = xl; this.path = path; Name = name;
            Windows = new Windows(new Window());
            Worksheets = new Sheets(this);
            Names = new Names(this);
        }

        internal Worksheet Sheet(IXLWorksheet ws)
        {
            if (!sheets.TryGetValue(ws, out Worksheet s)) sheets[ws] = s = new Worksheet(this, ws);
            return s;
        }

        public Application Parent { get; }
        public string Name { get; private set; }
        public Windows Windows { get; }
        public Sheets Worksheets { get; }
        public Sheets Sheets => Worksheets;
        public Names Names { get; }

        // Brings the workbook to the front in Excel; there is no screen here.
        public void Activate() { }

        // A workbook never saved goes where Excel puts it: its name in the Documents folder.
        public void Save() => SaveAs(path ?? Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), Name + ".xlsx"));

        public void SaveAs(object Filename, object FileFormat = null)
        {
            string full = Path.GetFullPath((string)Filename);
            if (full == path) xl.Save(); else xl.SaveAs(full);
            path = full; Name = Path.GetFileName(full); changed = false;
        }

        // Without SaveChanges Excel would ask whether to save; it is taken as "Don't Save".
        public void Close(object SaveChanges = null, object Filename = null, object RouteWorkbook = null)
        {
            if (SaveChanges != null && !(SaveChanges is Missing) && Convert.ToBoolean(SaveChanges))
            {
                if (Filename is string f) SaveAs(f); else Save();
            }
            Parent.Workbooks.open.Remove(this);
            xl.Dispose();
        }
    }

    public class Window
    {
        public bool Visible { get; set; } = true;
    }

    public class Windows : IEnumerable
    {
        readonly List<Window> list;
        internal Windows(Window w) { list = new List<Window> { w }; }
        public int Count => list.Count;
        public Window this[object Index] => list[Convert.ToInt32(Index) - 1];
        public IEnumerator GetEnumerator() => list.GetEnumerator();
    }

    // Worksheets by 1-based position or by name, in workbook order.
    public class Sheets : IEnumerable
    {
        readonly Workbook wb;
        internal Sheets(Workbook wb) { this.wb = wb; }
        public int Count => wb.xl.Worksheets.Count;
        public Worksheet this[object Index] => wb.Sheet(Index is string s ? wb.xl.Worksheet(s) : wb.xl.Worksheet(Convert.ToInt32(Index)));
        public IEnumerator GetEnumerator() => wb.xl.Worksheets.Select(wb.Sheet).ToList().GetEnumerator();
    }

    // Defined names: the workbook's, then each sheet's own (named "Sheet!Name" as Excel lists them).
    public partial class Names : IEnumerable
    {
        readonly Workbook wb;
        internal Names(Workbook wb) { this.wb = wb; }
        List<Name> All()
        {
            List<Name> all = wb.xl.NamedRanges.Select(n => (Name)new DefinedName(wb, n.Name, n)).ToList();
            foreach (IXLWorksheet ws in wb.xl.Worksheets)
                all.AddRange(ws.NamedRanges.Select(n => new DefinedName(wb, ws.Name + "!" + n.Name, n)));
            return all;
        }
        public int Count => All().Count;
        public Name this[object Index] => Index is string s ? All().First(n => string.Equals(n.Name, s, StringComparison.OrdinalIgnoreCase)) : All()[Convert.ToInt32(Index) - 1];
        public IEnumerator GetEnumerator() => All().GetEnumerator();
    }

    // Excel's Name is an interface (a C# class cannot hold a member named as itself).
    public partial interface Name
    {
        string Name { get; }
        string RefersTo { get; }
        Range RefersToRange { get; }
    }

    public partial class DefinedName : Name
    {
        readonly Workbook wb;
        readonly IXLNamedRange named;
        internal DefinedName(Workbook wb, string name, IXLNamedRange named) { this.wb = wb; Name = name; this.named = named; }
        public string Name { get; }
        public string RefersTo => "=" + named.RefersTo;
        public Range RefersToRange
        {
            get { IXLRange r = named.Ranges.First(); return new Range(wb.Sheet(r.Worksheet), r.RangeAddress); }
        }
    }
}
