// Stand-in for the Revit API members the Parameter Transformer (003, 2014ParameterXfmr.dll) calls:
// groups, openings, wall sweep hosts, door rooms, checkout status, worksets as previews, format
// options, curve comparison and arc/ellipse measures.
// Model file: Group/GroupType/Opening elements by class; hosts="id id" on a WallSweep, host="id" on an
// Opening, fromRoom/toRoom="id" on a door; an arc or ellipse curve
// carries center="x,y,z" and radius (radiusX/radiusY).
using System;
using System.Collections.Generic;
using System.Linq;

namespace Autodesk.Revit.DB
{
    public partial class Group : Element
    {
        public GroupType GroupType { get { return Document.GetElement(TypeId) as GroupType; } }
    }
    public partial class GroupType : ElementType { }

    public partial class Opening : Element
    {
        public Element Host { get { return Document.GetElement(new ElementId(int.Parse(Attr("host") ?? "-1"))); } }
    }

    public partial class WallSweep
    {
        public IList<ElementId> GetHostIds()
        {
            return (Attr("hosts") ?? "").Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries).Select(s => new ElementId(int.Parse(s))).ToList();
        }
    }

    public partial class FamilyInstance
    {
        Architecture.Room RoomAttr(string key) { return Attr(key) == null ? null : Document.GetElement(new ElementId(int.Parse(Attr(key)))) as Architecture.Room; }
        public Architecture.Room FromRoom { get { return RoomAttr("fromRoom"); } }
        public Architecture.Room ToRoom { get { return RoomAttr("toRoom"); } }
    }

    public partial class Family
    {
        public Category FamilyCategory { get { return Category; } }
    }

    public partial class ElementCategoryFilter
    {
        public ElementCategoryFilter(ElementId categoryId) : this((BuiltInCategory)categoryId.IntegerValue, false) { }
        public ElementCategoryFilter(ElementId categoryId, bool inverted) : this((BuiltInCategory)categoryId.IntegerValue, inverted) { }
    }

    public partial class ExternalFileReference
    {
        public ModelPath GetPath() { return GetAbsolutePath(); }
    }

    public partial class ScheduleField
    {
        public string ColumnHeading { get { return GetName(); } }
    }
    public partial class SchedulableField
    {
        /// <summary>
        /// A field whose parameter id names no element in the document gets an empty name here,
        /// whereas Revit gives the parameter's own name, built-in parameters included.
        /// </summary>
        public string GetName(Document document) { var e = document.GetElement(ParameterId); return e == null ? "" : e.Name; }
    }

    public enum CheckoutStatus { OwnedByCurrentUser, OwnedByOtherUser, NotOwned }
    public static partial class WorksharingUtils
    {
        public static CheckoutStatus GetCheckoutStatus(Document document, ElementId id)
        {
            var owner = document.GetElement(id).Attr("ownedBy");
            var user = document.Application == null ? Environment.UserName : document.Application.Username;
            return string.IsNullOrEmpty(owner) ? CheckoutStatus.NotOwned : owner == user ? CheckoutStatus.OwnedByCurrentUser : CheckoutStatus.OwnedByOtherUser;
        }
    }

    public partial class WorksetPreview
    {
        public WorksetId Id { get { return ((Workset)this).Id; } }
        public string Name { get { return ((Workset)this).Name; } }
    }
    public partial class Workset : WorksetPreview { }

    public enum UnitType { UT_Length = 0 }
    public partial class FormatOptions
    {
        internal FormatOptions(DisplayUnitType dut) { DisplayUnits = dut; }
        public DisplayUnitType DisplayUnits { get; }
    }
    public partial class Units
    {
        /// <summary>
        /// The unit type argument is ignored, so every call returns the length format, whereas
        /// Revit keeps separate format options for each unit type.
        /// </summary>
        public FormatOptions GetFormatOptions(UnitType unitType) { return new FormatOptions(length); }
    }

    public enum SetComparisonResult { Disjoint = 4, Overlap = 8, Subset = 16, Superset = 32, Equal = 64 }
    public abstract partial class Curve
    {
        // The stand-in's curves are bound (known by two end points).
        public bool IsBound { get { return true; } }
        // Equal when both curves have the same end points, Overlap when they share one.
        public SetComparisonResult Intersect(Curve curve)
        {
            XYZ a0 = GetEndPoint(0), a1 = GetEndPoint(1), b0 = curve.GetEndPoint(0), b1 = curve.GetEndPoint(1);
            if ((a0.IsAlmostEqualTo(b0) && a1.IsAlmostEqualTo(b1)) || (a0.IsAlmostEqualTo(b1) && a1.IsAlmostEqualTo(b0))) return SetComparisonResult.Equal;
            // Only end points are compared, so curves that cross away from their ends come out
            // Disjoint here, while Revit's Intersect works on the curves' geometry and reports
            // such a crossing as Overlap.
            return a0.IsAlmostEqualTo(b0) || a0.IsAlmostEqualTo(b1) || a1.IsAlmostEqualTo(b0) || a1.IsAlmostEqualTo(b1) ? SetComparisonResult.Overlap : SetComparisonResult.Disjoint;
        }
    }
    public partial class Arc
    {
        internal XYZ center; internal double radius;
        public XYZ Center { get { return center; } }
        public double Radius { get { return radius; } }
    }
    public partial class Ellipse
    {
        internal XYZ center; internal double radiusX, radiusY;
        public XYZ Center { get { return center; } }
        public double RadiusX { get { return radiusX; } }
        public double RadiusY { get { return radiusY; } }
    }
}
