// Stand-in for Revit's view members (RevitAPI.dll): 3D views and their section boxes, view family types, display
// settings, sheets and viewports, and sub-transactions. Settings are kept as attributes of the view in the model file.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Xml.Linq;

namespace Autodesk.Revit.DB
{
    public enum ViewFamily { Invalid, ThreeDimensional, Walkthrough, FloorPlan, CeilingPlan, Elevation, Section, Detail, Drafting, Legend, Schedule, Sheet, AreaPlan, StructuralPlan }
    public enum ViewDetailLevel { Undefined = 0, Coarse = 1, Medium = 2, Fine = 3 }
    public enum ViewDiscipline { Architectural = 1, Structural = 2, Mechanical = 4, Electrical = 8, Plumbing = 16, Coordination = 4095 }
    public enum DisplayStyle { Undefined, Wireframe, HLR, Shading, ShadingWithEdges, Rendering, Realistic, FlatColors, RealisticWithEdges }

    public partial class ViewFamilyType : ElementType
    {
        public ViewFamily ViewFamily { get { ViewFamily f; return Enum.TryParse(Attr("viewFamily"), out f) ? f : ViewFamily.Invalid; } }
    }

    public partial class Level
    {
        /// <summary>
        /// Returns Elevation unchanged. In Revit the two differ for a level whose type measures
        /// from the survey point, as ProjectElevation is always taken from the project origin.
        /// </summary>
        public double ProjectElevation { get { return Elevation; } }
    }

    public partial class View
    {
        T Setting<T>(string key, T otherwise) where T : struct { T v; return Enum.TryParse(Attr(key) ?? "", out v) ? v : otherwise; }
        void Set(string key, object value) { Document.CheckModifiable(); Attributes[key] = value.ToString(); }
        public DisplayStyle DisplayStyle { get { return Setting("displayStyle", DisplayStyle.Wireframe); } set { Set("displayStyle", value); } }
        public ViewDetailLevel DetailLevel { get { return Setting("detailLevel", ViewDetailLevel.Coarse); } set { Set("detailLevel", value); } }
        public ViewDiscipline Discipline { get { return Setting("discipline", ViewDiscipline.Architectural); } set { Set("discipline", value); } }
        public XYZ RightDirection { get { return Attr("right") == null ? XYZ.BasisX : UI.Selection.Selection.ParseXYZ(Attr("right")); } }
        /// <summary>The view's (sheet's) outline in its own plane: the XY of its box in the model file.</summary>
        public BoundingBoxUV Outline
        {
            get { var b = box ?? new BoundingBoxXYZ(); return new BoundingBoxUV(b.Min.X, b.Min.Y, b.Max.X, b.Max.Y); }
        }
        public void SetWorksetVisibility(WorksetId id, WorksetVisibility visibility)
        {
            Set("worksets", string.Join(" ", (Attr("worksets") ?? "").Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries)
                .Where(w => !w.StartsWith(id.IntegerValue + ":")).Concat(new[] { id.IntegerValue + ":" + visibility })));
        }
        /// <summary>Hides or shows a category in this view (the names of hidden categories are kept).</summary>
        public void SetVisibility(Category category, bool visible)
        {
            var hidden = (Attr("hiddenCategories") ?? "").Split(new[] { '|' }, StringSplitOptions.RemoveEmptyEntries).Where(n => n != category.Name).ToList();
            if (!visible) hidden.Add(category.Name);
            Set("hiddenCategories", string.Join("|", hidden));
        }
    }

    public partial class View3D
    {
        public static View3D CreateIsometric(Document document, ElementId viewFamilyTypeId)
        {
            var type = document.GetElement(viewFamilyTypeId) as ViewFamilyType;
            if (type == null || type.ViewFamily != ViewFamily.ThreeDimensional) throw new ArgumentException("viewFamilyTypeId is not a 3D view family type.");
            int n = 1;
            while (document.AllElements.Any(e => e is View && e.Name == "3D View " + n)) n++;
            var v = document.AddElement(new View3D(), "3D View " + n, BuiltInCategory.OST_Views);
            v.TypeId = viewFamilyTypeId;
            v.Attributes["viewType"] = ViewType.ThreeD.ToString();
            return v;
        }
        static string P(XYZ p) { return string.Join(",", new[] { p.X, p.Y, p.Z }.Select(d => d.ToString("R", CultureInfo.InvariantCulture))); }
        /// <summary>The section box (a sectionBox child in the model file, with its transform when it is turned).</summary>
        public BoundingBoxXYZ SectionBox
        {
            get
            {
                var x = Children.FirstOrDefault(c => c.Name == "sectionBox");
                if (x == null) return null;
                Func<string, XYZ> xyz = a => UI.Selection.Selection.ParseXYZ((string)x.Attribute(a));
                var b = new BoundingBoxXYZ { Min = xyz("min"), Max = xyz("max") };
                if (x.Attribute("origin") != null) b.Transform = new Transform(xyz("origin"), xyz("basisX"), xyz("basisY"), xyz("basisZ"));
                return b;
            }
            set
            {
                Document.CheckModifiable();
                Children.RemoveAll(c => c.Name == "sectionBox");
                var x = new XElement("sectionBox", new XAttribute("min", P(value.Min)), new XAttribute("max", P(value.Max)));
                var t = value.Transform;
                if (!t.IsIdentity)
                    x.Add(new XAttribute("origin", P(t.Origin)), new XAttribute("basisX", P(t.BasisX)), new XAttribute("basisY", P(t.BasisY)), new XAttribute("basisZ", P(t.BasisZ)));
                Children.Add(x);
            }
        }
    }

    public partial class ViewSheet
    {
        public ICollection<ElementId> GetAllViewports()
        {
            return Document.AllElements.OfType<Viewport>().Where(v => v.OwnerViewId == Id).Select(v => v.Id).ToList();
        }
    }

    /// <summary>A view placed on a sheet: owned by the sheet, attribute view = the placed view's id.</summary>
    public partial class Viewport : Element
    {
        public ElementId ViewId { get { return new ElementId(int.Parse(Attr("view") ?? "-1")); } }
        public ElementId SheetId { get { return OwnerViewId; } }
        public Outline GetBoxOutline() { var b = get_BoundingBox(null); return new Outline(b.Min, b.Max); }
        /// <summary>Places the view on the sheet centred at the point, sized by the view's box at its scale (attribute scale, 96 when absent).</summary>
        public static Viewport Create(Document document, ElementId viewSheetId, ElementId viewId, XYZ point)
        {
            var view = document.GetElement(viewId) as View;
            if (!(document.GetElement(viewSheetId) is ViewSheet) || view == null) throw new ArgumentException("Not a sheet and a view.");
            if (document.AllElements.OfType<Viewport>().Any(v => v.ViewId == viewId)) throw new ArgumentException("The view is already on a sheet.");
            var vb = view.get_BoundingBox(null) ?? new BoundingBoxXYZ();
            var half = vb.Max.Subtract(vb.Min).Multiply(0.5 / double.Parse(view.Attr("scale") ?? "96", CultureInfo.InvariantCulture));
            half = new XYZ(half.X, half.Y, 0);
            var vp = document.AddElement(new Viewport(), view.Name, BuiltInCategory.OST_Viewports);
            vp.OwnerViewId = viewSheetId;
            vp.Attributes["view"] = viewId.IntegerValue.ToString();
            vp.box = new BoundingBoxXYZ { Min = point.Subtract(half), Max = point.Add(half) };
            return vp;
        }
    }

    public partial class UV
    {
        public UV(double u, double v) { U = u; V = v; }
        public double U { get; }
        public double V { get; }
    }
    public partial class BoundingBoxUV
    {
        public BoundingBoxUV(double minU, double minV, double maxU, double maxV) { Min = new UV(minU, minV); Max = new UV(maxU, maxV); }
        public UV Min { get; }
        public UV Max { get; }
    }
    public partial class Outline
    {
        public Outline(XYZ min, XYZ max) { MinimumPoint = min; MaximumPoint = max; }
        public XYZ MinimumPoint { get; }
        public XYZ MaximumPoint { get; }
    }

    public partial class Transaction
    {
        public void SetName(string name) { Name = name; }
    }

    /// <summary>A part of an open transaction that can be rolled back on its own.</summary>
    public partial class SubTransaction : IDisposable
    {
        readonly Document doc; XElement snapshot; TransactionStatus status = TransactionStatus.Uninitialized;
        public SubTransaction(Document document) { doc = document; }
        public TransactionStatus Start()
        {
            doc.CheckModifiable();
            snapshot = StandIn.ModelFile.Save(doc);
            return status = TransactionStatus.Started;
        }
        /// <summary>
        /// Commits without checking that Start ran. Revit throws InvalidOperationException when a
        /// sub-transaction that has not been started is committed.
        /// </summary>
        public TransactionStatus Commit() { return status = TransactionStatus.Committed; }
        public TransactionStatus RollBack() { StandIn.ModelFile.Restore(doc, snapshot); return status = TransactionStatus.RolledBack; }
        public void Dispose() { if (status == TransactionStatus.Started) RollBack(); }
    }
}
