// Stand-in for Revit's Autodesk.Revit.ApplicationServices (RevitAPI.dll): the running application, its version and
// its open documents.
using System;
using System.Collections.Generic;
using Autodesk.Revit.DB;

namespace Autodesk.Revit.ApplicationServices
{
    public partial class ControlledApplication
    {
        /// <summary>
        /// Fixed at 2014 in this stub; Revit returns the version of the installation that is
        /// running.
        /// </summary>
        public string VersionNumber { get { return "2014"; } }
        public string VersionName { get { return "Autodesk Revit 2014"; } }
    }

    public partial class Application
    {
        /// <summary>
        /// A fixed version here too, as on ControlledApplication above.
        /// </summary>
        public string VersionNumber { get { return "2014"; } }
        public string VersionName { get { return "Autodesk Revit 2014"; } }
        public string Username { get { return Environment.UserName; } }
        public DocumentSet Documents { get; } = new DocumentSet();
        /// <summary>The document the host shows; the first opened unless set.</summary>
        public Document ActiveDocument { get; set; }
    }
}

namespace Autodesk.Revit.DB
{
    public partial class DocumentSet : IEnumerable<Document>
    {
        readonly List<Document> list = new List<Document>();
        public int Size { get { return list.Count; } }
        public bool IsEmpty { get { return list.Count == 0; } }
        public bool Insert(Document d) { if (list.Contains(d)) return false; list.Add(d); return true; }
        public bool Contains(Document d) { return list.Contains(d); }
        public IEnumerator<Document> GetEnumerator() { return list.GetEnumerator(); }
        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() { return list.GetEnumerator(); }
    }
}
