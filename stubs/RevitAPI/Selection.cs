// Stand-in for Revit's Autodesk.Revit.UI.Selection (RevitAPIUI.dll): reads the host's selection, and takes each
// pick from the next scripted pick of the model file (there is no one to click here).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Xml.Linq;
using Autodesk.Revit.DB;

namespace Autodesk.Revit.DB
{
    public partial class Reference
    {
        public Reference(Element element) { ElementId = element.Id; }
        public ElementId ElementId { get; }
        public XYZ GlobalPoint { get; internal set; }
    }
}

namespace Autodesk.Revit.UI.Selection
{
    public enum ObjectType { Nothing, Element, PointOnElement, Edge, Face, LinkedElement, Subelement }

    public interface ISelectionFilter
    {
        bool AllowElement(Element elem);
        bool AllowReference(Reference reference, XYZ position);
    }

    public partial class SelElementSet : ElementSet { }

    public partial class Selection
    {
        readonly Document doc;
        internal Selection(Document doc) { this.doc = doc; }

        /// <summary>The host's selection; changes to it are written back to the host's selection.</summary>
        public SelElementSet Elements
        {
            get
            {
                var set = new SelElementSet { doc = doc };
                foreach (var id in doc.SelectedIds) { var e = doc.GetElement(id); if (e != null) set.Insert(e); }
                return set;
            }
            set { doc.SelectedIds.Clear(); foreach (Element e in value) doc.SelectedIds.Add(e.Id); }
        }
        public ICollection<ElementId> GetElementIds() { return doc.SelectedIds.ToList(); }
        public void SetElementIds(ICollection<ElementId> ids) { doc.SelectedIds.Clear(); doc.SelectedIds.AddRange(ids); }

        XElement NextPick(string kind, string prompt)
        {
            if (doc.ScriptedPicks.Count == 0 || (string)doc.ScriptedPicks.Peek().Attribute("kind") == "cancel")
            {
                if (doc.ScriptedPicks.Count > 0) doc.ScriptedPicks.Dequeue();
                throw new Exceptions.OperationCanceledException("The user aborted the pick operation. (" + prompt + ")");
            }
            var pick = doc.ScriptedPicks.Dequeue();
            if ((string)pick.Attribute("kind") != kind)
                throw new System.InvalidOperationException("The next scripted pick is a " + (string)pick.Attribute("kind") + ", not a " + kind + " (" + prompt + ")");
            return pick;
        }
        internal static XYZ ParseXYZ(string s)
        {
            var p = s.Split(',').Select(v => double.Parse(v, CultureInfo.InvariantCulture)).ToArray();
            return new XYZ(p[0], p[1], p[2]);
        }

        public Reference PickObject(ObjectType type) { return PickObject(type, ""); }
        public Reference PickObject(ObjectType type, string prompt) { return PickObject(type, null, prompt); }
        /// <summary>
        /// The object type is ignored and the filter's AllowReference is never asked, unlike Revit,
        /// which restricts the pick to that ObjectType and consults both filter methods.
        /// </summary>
        public Reference PickObject(ObjectType type, ISelectionFilter filter, string prompt)
        {
            var pick = NextPick("object", prompt);
            var e = doc.GetElement(new ElementId((int)pick.Attribute("id")));
            if (e == null || (filter != null && !filter.AllowElement(e)))
                throw new System.InvalidOperationException("The scripted pick " + (string)pick.Attribute("id") + " is not an element this pick allows.");
            var r = new Reference(e);
            if (pick.Attribute("linked") != null) r.LinkedElementId = new ElementId((int)pick.Attribute("linked"));
            if (pick.Attribute("xyz") != null) r.GlobalPoint = ParseXYZ((string)pick.Attribute("xyz"));
            return r;
        }
        public XYZ PickPoint() { return PickPoint(""); }
        public XYZ PickPoint(string prompt) { return ParseXYZ((string)NextPick("point", prompt).Attribute("xyz")); }
    }
}
