// Stand-in for Revit's Autodesk.Revit.DB element and parameter members that VB code reaches by their indexed-property
// names (Element.Parameter(...), Element.BoundingBox(view)), element filters, labels and units (RevitAPI.dll).
using System;
using System.Collections.Generic;
using System.Linq;

namespace Autodesk.Revit.DB
{
    public partial class Element
    {
        // Revit's indexed properties Parameter[...] and BoundingBox[view], as VB calls them.
        public Parameter Parameter(string name) { return get_Parameter(name); }
        public Parameter Parameter(BuiltInParameter bip) { return get_Parameter(bip); }
        public Parameter Parameter(Definition definition) { return get_Parameter(definition); }
        public BoundingBoxXYZ BoundingBox(View view) { return get_BoundingBox(view); }

        public bool Pinned
        {
            get { return Attr("pinned") == "true"; }
            set { Document.CheckModifiable(); Attributes["pinned"] = value ? "true" : "false"; }
        }
        /// <summary>The types this element may take: the other types of its type's family, or of its type's class.</summary>
        public ICollection<ElementId> GetValidTypes()
        {
            var mine = Document.GetElement(TypeId);
            if (mine == null) return new List<ElementId>();
            var fam = mine.Attr("family");
            return Document.AllElements.Where(t => t.GetType() == mine.GetType() && (fam == null || t.Attr("family") == fam)).Select(t => t.Id).ToList();
        }
        public void ChangeTypeId(ElementId typeId)
        {
            Document.CheckModifiable();
            if (!GetValidTypes().Contains(typeId)) throw new ArgumentException("The type is not valid for this element.");
            TypeId = typeId;
        }
    }

    public partial class ParameterSetIterator : IEnumerator<Parameter>
    {
        readonly List<Parameter> list; int i = -1;
        internal ParameterSetIterator(List<Parameter> list) { this.list = list; }
        public Parameter Current { get { return list[i]; } }
        object System.Collections.IEnumerator.Current { get { return Current; } }
        public bool MoveNext() { return ++i < list.Count; }
        public void Reset() { i = -1; }
        public void Dispose() { }
    }

    public partial class Category
    {
        /// <summary>Elements carry top-level categories here (the stand-in has no subcategories), which have no parent.</summary>
        public Category Parent { get { return null; } }
    }

    public partial class Parameter
    {
        /// <summary>The project's display unit: the stand-in's documents keep one (length) display unit.</summary>
        public DisplayUnitType DisplayUnitType
        {
            get
            {
                if (StorageType != StorageType.Double) throw new Exceptions.InvalidOperationException("The parameter has no unit.");
                // Every double parameter, including angles and areas, gets the document's length
                // unit here, unlike Revit, where a parameter reports the display unit of its own
                // unit type.
                return Element.Document.GetUnits().GetDisplayUnitType();
            }
        }
    }

    public abstract partial class ElementFilter
    {
        internal abstract bool Passes(Element e);
    }
    public partial class ElementCategoryFilter : ElementFilter
    {
        readonly int category; readonly bool inverted;
        public ElementCategoryFilter(BuiltInCategory category) : this(category, false) { }
        public ElementCategoryFilter(BuiltInCategory category, bool inverted) { this.category = (int)category; this.inverted = inverted; }
        internal override bool Passes(Element e) { return (e.Category != null && e.Category.Id.IntegerValue == category) != inverted; }
    }
    public partial class ElementClassFilter : ElementFilter
    {
        readonly Type type; readonly bool inverted;
        public ElementClassFilter(Type type) : this(type, false) { }
        public ElementClassFilter(Type type, bool inverted) { this.type = type; this.inverted = inverted; }
        internal override bool Passes(Element e) { return type.IsInstanceOfType(e) != inverted; }
    }
    public partial class LogicalAndFilter : ElementFilter
    {
        readonly ElementFilter a, b;
        public LogicalAndFilter(ElementFilter a, ElementFilter b) { this.a = a; this.b = b; }
        internal override bool Passes(Element e) { return a.Passes(e) && b.Passes(e); }
    }
    public partial class FilteredElementCollector
    {
        public FilteredElementCollector WherePasses(ElementFilter filter) { return Where(filter.Passes); }
    }

    /// <summary>The user-visible names of built-in parameters (English); a parameter without one shows its number.</summary>
    public static partial class LabelUtils
    {
        static readonly Dictionary<int, string> Labels = new Dictionary<int, string>
        {
            { -1001336, "Family" }, { -1140362, "Category" }, { -1006601, "Sheet Number" },
            { (int)BuiltInParameter.ELEM_TYPE_PARAM, "Type" }, { (int)BuiltInParameter.ELEM_FAMILY_AND_TYPE_PARAM, "Family and Type" },
            { (int)BuiltInParameter.ELEM_CATEGORY_PARAM, "Category" }, { (int)BuiltInParameter.SHEET_NAME, "Sheet Name" },
            { (int)BuiltInParameter.SHEET_NUMBER, "Sheet Number" }, { (int)BuiltInParameter.VIEWPORT_SHEET_NUMBER, "Sheet Number" },
            { (int)BuiltInParameter.WALL_BASE_CONSTRAINT, "Base Constraint" }, { (int)BuiltInParameter.WALL_HEIGHT_TYPE, "Top Constraint" },
        };
        public static string GetLabelFor(BuiltInParameter bip)
        {
            string s;
            // A parameter outside the table falls back to its enum member's name, while Revit
            // returns a localized label for each built-in parameter.
            return Labels.TryGetValue((int)bip, out s) ? s : bip.ToString();
        }
    }

    // Numbers are the stand-in's own, except DUT_DECIMETERS, which the add-ins name by its number (236).
    public enum DisplayUnitType
    {
        DUT_UNDEFINED = -2, DUT_METERS = 0, DUT_CENTIMETERS = 1, DUT_MILLIMETERS = 2, DUT_DECIMAL_FEET = 3,
        DUT_FEET_FRACTIONAL_INCHES = 4, DUT_FRACTIONAL_INCHES = 5, DUT_DECIMAL_INCHES = 6, DUT_METERS_CENTIMETERS = 9,
        DUT_GENERAL = 10, DUT_DECIMETERS = 236
    }

    /// <summary>The project's units: the model file gives the length display unit on its ProjectInfo element
    /// (units="DUT_MILLIMETERS"); Revit's default is feet and fractional inches.</summary>
    public partial class Units
    {
        readonly DisplayUnitType length;
        internal Units(DisplayUnitType length) { this.length = length; }
        public DisplayUnitType GetDisplayUnitType() { return length; }
    }

    public partial class Document
    {
        public Units GetUnits()
        {
            var info = AllElements.OfType<ProjectInfo>().FirstOrDefault();
            DisplayUnitType dut;
            return new Units(info != null && Enum.TryParse(info.Attr("units") ?? "", out dut) ? dut : DisplayUnitType.DUT_FEET_FRACTIONAL_INCHES);
        }
    }

    public static partial class UnitUtils
    {
        static double Factor(DisplayUnitType dut)
        {
            switch (dut)
            {
                case DisplayUnitType.DUT_MILLIMETERS: return 304.8;
                case DisplayUnitType.DUT_CENTIMETERS: return 30.48;
                case DisplayUnitType.DUT_DECIMETERS: return 3.048;
                case DisplayUnitType.DUT_METERS: case DisplayUnitType.DUT_METERS_CENTIMETERS: return 0.3048;
                case DisplayUnitType.DUT_FRACTIONAL_INCHES: case DisplayUnitType.DUT_DECIMAL_INCHES: return 12;
                default: return 1;
            }
        }
        public static double ConvertFromInternalUnits(double value, DisplayUnitType dut) { return value * Factor(dut); }
        public static double ConvertToInternalUnits(double value, DisplayUnitType dut) { return value / Factor(dut); }
    }
}
