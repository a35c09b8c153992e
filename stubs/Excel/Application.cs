// Stand-in for Excel's Application, Workbooks and XlWindowState (Microsoft.Office.Interop.Excel).
// There is no screen: a workbook that Excel would leave open and visible when the program ends
// is saved to a file, and its path is printed.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Runtime.InteropServices;

namespace Microsoft.Office.Interop.Excel
{
    public enum XlWindowState { xlMaximized = -4137, xlMinimized = -4140, xlNormal = -4143 }

    [ProgId("Excel.Application"), ComVisible(true)]
    public partial class Application
    {
        static readonly List<Application> running = new List<Application>();
        static bool exitDone;

        static Application()
        {
            AppDomain.CurrentDomain.ProcessExit += (s, e) => SaveLeftOpen();
            AppDomain.CurrentDomain.DomainUnload += (s, e) => SaveLeftOpen();
        }

        public Application()
        {
            Workbooks = new Workbooks(this);
            lock (running) running.Add(this);
        }

        public Workbooks Workbooks { get; }
        public bool Visible { get; set; }
        public bool DisplayAlerts { get; set; } = true;
        public bool ScreenUpdating { get; set; } = true;
        public XlWindowState WindowState { get; set; } = XlWindowState.xlNormal;

        // Excel closes every workbook without saving (after DisplayAlerts = False, or as a save
        // prompt would be answered "Don't Save") and ends.
        public void Quit()
        {
            foreach (Workbook wb in new List<Workbook>(Workbooks.open)) wb.Close(false);
            lock (running) running.Remove(this);
        }

        // What a user would be left looking at: each open workbook of a visible Excel. One saved and
        // unchanged is already in its file; any other is saved to a new .xlsx in the temp folder.
        static void SaveLeftOpen()
        {
            lock (running)
            {
                if (exitDone) return;
                exitDone = true;
                foreach (Application app in running)
                    foreach (Workbook wb in app.Workbooks.open)
                    {
                        if (!app.Visible || !wb.Windows[1].Visible) continue;
                        string path = wb.path;
                        if (path == null || wb.changed)
                        {
                            path = Path.Combine(Path.GetTempPath(), Path.GetFileNameWithoutExtension(wb.Name) + "-left-open-" + Guid.NewGuid().ToString("N").Substring(0, 8) + ".xlsx");
                            wb.xl.SaveAs(path);
                        }
                        Console.WriteLine("Excel stand-in: workbook left open saved to " + path);
                    }
            }
        }
    }

    public class Workbooks : IEnumerable
    {
        internal readonly List<Workbook> open = new List<Workbook>();
        readonly Application app;
        int added;
        internal Workbooks(Application app) { this.app = app; }

        public int Count => open.Count;
        public Workbook this[object Index] => Index is string s ? open.Find(w => string.Equals(w.Name, s, StringComparison.OrdinalIgnoreCase)) : open[Convert.ToInt32(Index) - 1];
        public IEnumerator GetEnumerator() => open.GetEnumerator();

        public Workbook Open(string Filename)
        {
            string full = Path.GetFullPath(Filename);
            Workbook wb = open.Find(w => w.path == full) ?? new Workbook(app, new ClosedXML.Excel.XLWorkbook(full), full, Path.GetFileName(full));
            if (!open.Contains(wb)) open.Add(wb);
            return wb;
        }

        // A new workbook "BookN" with one sheet, or an unsaved copy of the template file given.
        public Workbook Add(object Template = null)
        {
            added++;
            ClosedXML.Excel.XLWorkbook xl;
            if (Template is string t) xl = new ClosedXML.Excel.XLWorkbook(Path.GetFullPath(t));
            else { xl = new ClosedXML.Excel.XLWorkbook(); xl.AddWorksheet("Sheet1"); }
            var wb = new Workbook(app, xl, null, "Book" + added);
            open.Add(wb);
            return wb;
        }
    }
}
