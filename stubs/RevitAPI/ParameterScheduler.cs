// Stand-in for Revit's parameter definitions (RevitAPI.dll), grown for the Parameter Scheduler: shared parameter
// files (DefinitionFile/Groups/ExternalDefinition, read from and written to the real text file), project parameter
// bindings (kept in the model file and applied to the elements of the bound categories), family documents
// (EditFamily, LoadFamily, OpenDocumentFile, FamilyManager with parameters and types, kept as <familyParameter>
// and <familyType> children of the Family element), schedules (fields and the elements they show) and Wall.Create.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Xml.Linq;
using Autodesk.Revit.DB;

namespace Autodesk.Revit.DB
{
    public enum ParameterType
    {
        Invalid, Text, Integer, Number, Length, Area, Volume, Angle, URL, Material, YesNo, FamilyType, LoadClassification, NumberOfPoles,
        Acceleration, AreaForce, AreaForcePerLength, BarDiameter, ColorTemperature, CrackWidth, Currency, DisplacementDeflection,
        ElectricalApparentPower, ElectricalCableTraySize, ElectricalConduitSize, ElectricalCurrent, ElectricalDemandFactor, ElectricalEfficacy,
        ElectricalFrequency, ElectricalIlluminance, ElectricalLuminance, ElectricalLuminousFlux, ElectricalLuminousIntensity, ElectricalPotential,
        ElectricalPower, ElectricalPowerDensity, ElectricalResistivity, ElectricalTemperature, ElectricalWattage, Energy, FixtureUnit, Force,
        ForceLengthPerAngle, ForcePerLength, HVACAirflow, HVACAirflowDensity, HVACAirflow_DividedByCoolingLoad, HVACAirflow_DividedByVolume,
        HVACArea_DividedByCoolingLoad, HVACArea_DividedByHeatingLoad, HVACCoefficientOfHeatTransfer, HVACCoolingLoad, HVACCoolingLoad_DividedByArea,
        HVACCoolingLoad_DividedByVolume, HVACCrossSection, HVACDensity, HVACDuctInsulationThickness, HVACDuctLiningThickness, HVACDuctSize,
        HVACEnergy, HVACFactor, HVACFriction, HVACHeatGain, HVACHeatingLoad, HVACHeatingLoad_DividedByArea, HVACHeatingLoad_DividedByVolume,
        HVACPermeability, HVACPower, HVACPowerDensity, HVACPressure, HVACRoughness, HVACSlope, HVACSpecificHeat, HVACSpecificHeatOfVaporization,
        HVACTemperature, HVACTemperatureDifference, HVACThermalMass, HVACThermalResistance, HVACVelocity, HVACViscosity, LinearForce,
        LinearForceLengthPerAngle, LinearForcePerLength, LinearForceScale, Mass, MassDensity, MassPerUnitArea, MassPerUnitLength, Moment,
        MomentOfInertia, Period, PipeInsulationThickness, PipeSize, PipingDensity, PipingFlow, PipingFriction, PipingPressure, PipingRoughness,
        PipingSlope, PipingTemperature, PipingVelocity, PipingViscosity, PipingVolume, Pulsation, ReinforcementArea, ReinforcementAreaPerUnitLength,
        ReinforcementCover, ReinforcementLength, ReinforcementSpacing, ReinforcementVolume, Rotation, SectionArea, SectionDimension, SectionModulus,
        SectionProperty, Slope, Stationing, StructuralFrequency, StructuralVelocity, SurfaceArea, ThermalExpansion, UnitWeight, WarpingConstant,
        Weight, WeightPerUnitLength, WireSize
    }

    public enum BuiltInParameterGroup
    {
        INVALID = -1, PG_ADSK_MODEL_PROPERTIES, PG_AELECTRICAL, PG_ANALYSIS_RESULTS, PG_ANALYTICAL_ALIGNMENT, PG_ANALYTICAL_MODEL, PG_ANALYTICAL_PROPERTIES,
        PG_AREA, PG_CONCEPTUAL_ENERGY_DATA, PG_CONCEPTUAL_ENERGY_DATA_BUILDING_SERVICES, PG_CONSTRAINTS, PG_CONSTRUCTION,
        PG_CONTINUOUSRAIL_BEGIN_BOTTOM_EXTENSION, PG_CONTINUOUSRAIL_END_TOP_EXTENSION, PG_DATA, PG_DISPLAY, PG_ELECTRICAL, PG_ELECTRICAL_CIRCUITING,
        PG_ELECTRICAL_LIGHTING, PG_ELECTRICAL_LOADS, PG_ENERGY_ANALYSIS, PG_ENERGY_ANALYSIS_CONCEPTUAL_MODEL, PG_ENERGY_ANALYSIS_DETAILED_AND_CONCEPTUAL_MODELS,
        PG_ENERGY_ANALYSIS_DETAILED_MODEL, PG_FIRE_PROTECTION, PG_FITTING, PG_FLEXIBLE, PG_GENERAL, PG_GEOMETRY, PG_GRAPHICS, PG_GREEN_BUILDING,
        PG_IDENTITY_DATA, PG_IFC, PG_INSULATION, PG_LENGTH, PG_LIGHT_PHOTOMETRICS, PG_LINING, PG_MATERIALS, PG_MECHANICAL, PG_MECHANICAL_AIRFLOW,
        PG_MECHANICAL_LOADS, PG_NODES, PG_OVERALL_LEGEND, PG_PATTERN, PG_PATTERN_APPLICATION, PG_PHASING, PG_PLUMBING, PG_PROFILE, PG_PROFILE_1,
        PG_PROFILE_2, PG_RAILING_SYSTEM_FAMILY_HANDRAILS, PG_RAILING_SYSTEM_FAMILY_SEGMENT_PATTERN, PG_RAILING_SYSTEM_FAMILY_TOP_RAIL,
        PG_RAILING_SYSTEM_SECONDARY_FAMILY_HANDRAILS, PG_RAILING_SYSTEM_SEGMENT_PATTERN_REMAINDER, PG_RAILING_SYSTEM_SEGMENT_PATTERN_REPEAT,
        PG_RAILING_SYSTEM_SEGMENT_POSTS, PG_RAILING_SYSTEM_SEGMENT_U_GRID, PG_RAILING_SYSTEM_SEGMENT_V_GRID, PG_REBAR_ARRAY, PG_REBAR_SYSTEM_LAYERS,
        PG_ROTATION_ABOUT, PG_SEGMENTS_FITTINGS, PG_SLAB_SHAPE_EDIT, PG_SPLIT_PROFILE_DIMENSIONS, PG_STAIRS_CALCULATOR_RULES,
        PG_STAIRS_OPEN_END_CONNECTION, PG_STAIRS_SUPPORTS, PG_STAIRS_TREADS_RISERS, PG_STAIRS_WINDERS, PG_STAIR_RISERS, PG_STAIR_STRINGERS,
        PG_STAIR_TREADS, PG_STRUCTURAL, PG_STRUCTURAL_ANALYSIS, PG_SUPPORT, PG_SYSTEMTYPE_RISEDROP, PG_TERMINTATION, PG_TEXT, PG_TITLE,
        PG_TRANSLATION_IN, PG_TRUSS_FAMILY_BOTTOM_CHORD, PG_TRUSS_FAMILY_DIAG_WEB, PG_TRUSS_FAMILY_TOP_CHORD, PG_TRUSS_FAMILY_VERT_WEB,
        PG_VIEW_CAMERA, PG_VIEW_EXTENTS, PG_VISIBILITY
    }

    static class Kinds
    {
        internal static T Parse<T>(string s, T otherwise) where T : struct { T v; return Enum.TryParse(s ?? "", out v) ? v : otherwise; }
        internal static StorageType Storage(ParameterType t)
        {
            switch (t)
            {
                case ParameterType.Text: case ParameterType.URL: return StorageType.String;
                case ParameterType.Integer: case ParameterType.YesNo: case ParameterType.NumberOfPoles: return StorageType.Integer;
                case ParameterType.Material: case ParameterType.FamilyType: case ParameterType.LoadClassification: return StorageType.ElementId;
                default: return StorageType.Double;
            }
        }
        internal static ParameterType FromStorage(StorageType s)
        {
            return s == StorageType.Integer ? ParameterType.Integer : s == StorageType.Double ? ParameterType.Number
                : s == StorageType.ElementId ? ParameterType.Material : ParameterType.Text;
        }
        internal static object Parse(StorageType s, string v)
        {
            if (v == null) return null;
            return s == StorageType.Double ? double.Parse(v, CultureInfo.InvariantCulture) : s == StorageType.Integer ? int.Parse(v)
                : s == StorageType.ElementId ? new ElementId(int.Parse(v)) : (object)v;
        }
        internal static string Text(object v) { return v == null ? null : v is double ? ((double)v).ToString("R", CultureInfo.InvariantCulture) : v.ToString(); }
    }

    public partial class Definition
    {
        internal ParameterType? type;
        internal BuiltInParameterGroup group = BuiltInParameterGroup.INVALID;
        internal Parameter Owner;
        public ParameterType ParameterType { get { return type ?? (Owner != null ? Kinds.FromStorage(Owner.StorageType) : ParameterType.Text); } }
        public BuiltInParameterGroup ParameterGroup { get { return group; } }
    }

    public partial class ExternalDefinition : Definition
    {
        internal ExternalDefinition(string name, Guid guid, ParameterType type, bool visible, DefinitionGroup owner) : base(name)
        {
            GUID = guid; this.type = type; Visible = visible; OwnerGroup = owner;
        }
        public Guid GUID { get; }
        public bool Visible { get; }
        public DefinitionGroup OwnerGroup { get; }
    }

    public partial class Parameter
    {
        internal string guid;
        public Guid GUID { get { if (guid == null) throw new Exceptions.InvalidOperationException("The parameter is not shared."); return new Guid(guid); } }
        /// <summary>A shared parameter's id is that of the document's SharedParameterElement of its GUID (schedule fields name it).</summary>
        internal ElementId SharedElementId()
        {
            if (guid == null || Element.Document == null) return null;
            var e = Element.Document.AllElements.OfType<SharedParameterElement>().FirstOrDefault(s => string.Equals(s.Attr("guid"), guid, StringComparison.OrdinalIgnoreCase));
            return e == null ? null : e.Id;
        }
    }

    public partial class SharedParameterElement : Element { }

    // ---------------------------------------------------------------- shared parameter files
    /// <summary>A shared parameter file: "*META/META", "*GROUP ID NAME", "*PARAM GUID NAME DATATYPE DATACATEGORY GROUP VISIBLE" lines.</summary>
    public partial class DefinitionFile
    {
        internal readonly string path;
        internal readonly List<DefinitionGroup> groups = new List<DefinitionGroup>();
        internal DefinitionFile(string path)
        {
            this.path = path;
            Groups = new DefinitionGroups(this);
            var lines = File.ReadAllLines(path).Select(l => l.Split('\t')).ToList();
            foreach (var l in lines.Where(l => l[0] == "GROUP" && l.Length >= 3)) groups.Add(new DefinitionGroup(this, int.Parse(l[1]), l[2]));
            foreach (var l in lines.Where(l => l[0] == "PARAM" && l.Length >= 7))
            {
                var g = groups.FirstOrDefault(x => x.id.ToString() == l[5]);
                if (g != null) g.Definitions.list.Add(new ExternalDefinition(l[2], new Guid(l[1]), TypeOf(l[3]), l[6] != "0", g));
            }
        }
        static string Name(ParameterType t) { return t == ParameterType.YesNo ? "YESNO" : string.Concat(t.ToString().Select((c, i) => i > 0 && char.IsUpper(c) && !char.IsUpper(t.ToString()[i - 1]) ? "_" + c : c.ToString())).ToUpperInvariant(); }
        static ParameterType TypeOf(string s) { return Enum.GetValues(typeof(ParameterType)).Cast<ParameterType>().FirstOrDefault(t => Name(t) == s); }
        internal void Write()
        {
            var sb = new StringBuilder("# This is a Revit shared parameter file.\r\n# Do not edit manually.\r\n*META\tVERSION\tMINVERSION\r\nMETA\t2\t1\r\n*GROUP\tID\tNAME\r\n");
            foreach (var g in groups) sb.Append("GROUP\t" + g.id + "\t" + g.Name + "\r\n");
            sb.Append("*PARAM\tGUID\tNAME\tDATATYPE\tDATACATEGORY\tGROUP\tVISIBLE\r\n");
            foreach (var g in groups)
                foreach (ExternalDefinition d in g.Definitions)
                    sb.Append("PARAM\t" + d.GUID + "\t" + d.Name + "\t" + Name(d.ParameterType) + "\t\t" + g.id + "\t" + (d.Visible ? "1" : "0") + "\r\n");
            File.WriteAllText(path, sb.ToString(), Encoding.Unicode);
        }
        public string Filename { get { return path; } }
        public DefinitionGroups Groups { get; }
    }

    public partial class DefinitionGroups : IEnumerable<DefinitionGroup>
    {
        readonly DefinitionFile file;
        internal DefinitionGroups(DefinitionFile file) { this.file = file; }
        public DefinitionGroup this[string name] { get { return file.groups.FirstOrDefault(g => g.Name == name); } }
        public int Size { get { return file.groups.Count; } }
        public DefinitionGroup Create(string name)
        {
            if (this[name] != null) throw new ArgumentException("The group " + name + " exists already.");
            var g = new DefinitionGroup(file, file.groups.Count == 0 ? 1 : file.groups.Max(x => x.id) + 1, name);
            file.groups.Add(g);
            file.Write();
            return g;
        }
        public IEnumerator<DefinitionGroup> GetEnumerator() { return file.groups.ToList().GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    public partial class DefinitionGroup
    {
        internal readonly DefinitionFile file;
        internal readonly int id;
        internal DefinitionGroup(DefinitionFile file, int id, string name) { this.file = file; this.id = id; Name = name; Definitions = new Definitions(this); }
        public string Name { get; }
        public Definitions Definitions { get; }
    }

    public partial class Definitions : IEnumerable<Definition>
    {
        readonly DefinitionGroup group;
        internal readonly List<ExternalDefinition> list = new List<ExternalDefinition>();
        internal Definitions(DefinitionGroup group) { this.group = group; }
        public Definition this[string name] { get { return list.FirstOrDefault(d => d.Name == name); } }
        public int Size { get { return list.Count; } }
        public Definition Create(string name, ParameterType type, bool visible)
        {
            if (group.file.groups.Any(g => g.Definitions[name] != null)) throw new ArgumentException("A parameter named " + name + " exists already in the file.");
            var d = new ExternalDefinition(name, Guid.NewGuid(), type, visible, group);
            list.Add(d);
            group.file.Write();
            return d;
        }
        public Definition Create(string name, ParameterType type) { return Create(name, type, true); }
        public IEnumerator<Definition> GetEnumerator() { return list.Cast<Definition>().ToList().GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    // ---------------------------------------------------------------- bindings
    public partial class CategorySet : IEnumerable<Category>
    {
        internal readonly List<Category> list = new List<Category>();
        public bool Insert(Category c) { if (list.Contains(c)) return false; list.Add(c); return true; }
        public bool Contains(Category c) { return list.Contains(c); }
        public int Size { get { return list.Count; } }
        public bool IsEmpty { get { return list.Count == 0; } }
        public IEnumerator<Category> GetEnumerator() { return list.ToList().GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }
    public abstract partial class Binding { }
    public abstract partial class ElementBinding : Binding
    {
        public CategorySet Categories { get; set; } = new CategorySet();
    }
    public partial class InstanceBinding : ElementBinding { public InstanceBinding() { } public InstanceBinding(CategorySet c) { Categories = c; } }
    public partial class TypeBinding : ElementBinding { public TypeBinding() { } public TypeBinding(CategorySet c) { Categories = c; } }

    /// <summary>The project's parameter bindings, kept as &lt;binding&gt; children of a ProjectParameters element.</summary>
    public partial class BindingMap
    {
        readonly Document doc;
        internal BindingMap(Document doc) { this.doc = doc; }
        Element Holder(bool create)
        {
            var h = doc.AllElements.FirstOrDefault(e => e.GetType() == typeof(Element) && e.name == "Project Parameters");
            if (h == null && create) h = doc.AddElement(new Element(), "Project Parameters", null);
            return h;
        }
        IEnumerable<XElement> All { get { var h = Holder(false); return h == null ? Enumerable.Empty<XElement>() : h.Children.Where(c => c.Name == "binding"); } }
        XElement Find(Definition d) { return All.FirstOrDefault(b => (string)b.Attribute("name") == d.Name); }
        public bool Contains(Definition d) { return Find(d) != null; }
        public int Size { get { return All.Count(); } }
        public bool Insert(Definition d, Binding b) { return Insert(d, b, BuiltInParameterGroup.PG_DATA); }
        public bool Insert(Definition d, Binding b, BuiltInParameterGroup group) { if (Find(d) != null) return false; return Put(d, b, group); }
        public bool ReInsert(Definition d, Binding b) { var old = Find(d); return Put(d, b, old == null ? BuiltInParameterGroup.PG_DATA : Kinds.Parse((string)old.Attribute("group"), BuiltInParameterGroup.PG_DATA)); }
        public bool ReInsert(Definition d, Binding b, BuiltInParameterGroup group) { return Put(d, b, group); }
        bool Put(Definition d, Binding b, BuiltInParameterGroup group)
        {
            doc.CheckModifiable();
            var eb = (ElementBinding)b;
            var old = Find(d);
            if (old != null) old.Remove();
            var ext = d as ExternalDefinition;
            var guid = ext != null ? ext.GUID.ToString() : d.Owner != null ? d.Owner.guid : null;
            var x = new XElement("binding", new XAttribute("name", d.Name), new XAttribute("kind", b is TypeBinding ? "type" : "instance"),
                new XAttribute("datatype", d.ParameterType), new XAttribute("group", group), new XAttribute("categories", string.Join("|", eb.Categories.Select(c => c.Name))));
            if (guid != null) x.Add(new XAttribute("guid", guid));
            Holder(true).Children.Add(x);
            Apply(doc, x, null);
            return true;
        }
        /// <summary>Gives the elements of the bound categories (or only the one given) the bound parameter.</summary>
        internal static void Apply(Document doc, XElement b, Element only)
        {
            var cats = ((string)b.Attribute("categories")).Split('|');
            bool type = (string)b.Attribute("kind") == "type";
            var ptype = Kinds.Parse((string)b.Attribute("datatype"), ParameterType.Text);
            foreach (var e in only != null ? new[] { only } : doc.AllElements.ToArray())
                if (e.Category != null && cats.Contains(e.Category.Name) && (e is ElementType) == type && e.get_Parameter((string)b.Attribute("name")) == null)
                {
                    var p = e.AddParameter((string)b.Attribute("name"), BuiltInParameter.INVALID, Kinds.Storage(ptype), null, false);
                    p.guid = (string)b.Attribute("guid"); p.IsShared = p.guid != null; p.Definition.type = ptype;
                    p.Definition.group = Kinds.Parse((string)b.Attribute("group"), BuiltInParameterGroup.INVALID);
                }
        }
        internal static void ApplyAll(Document doc, Element e) { foreach (var b in new BindingMap(doc).All) Apply(doc, b, e); }
        public DefinitionBindingMapIterator ForwardIterator() { return new DefinitionBindingMapIterator(doc, All.ToList()); }
    }

    public partial class DefinitionBindingMapIterator
    {
        readonly Document doc;
        readonly List<XElement> items;
        int at = -1;
        internal DefinitionBindingMapIterator(Document doc, List<XElement> items) { this.doc = doc; this.items = items; }
        public bool MoveNext() { return ++at < items.Count; }
        public void Reset() { at = -1; }
        XElement X { get { return items[at]; } }
        public Definition Key
        {
            get
            {
                var d = new InternalDefinition((string)X.Attribute("name"), BuiltInParameter.INVALID);
                d.type = Kinds.Parse((string)X.Attribute("datatype"), ParameterType.Text);
                d.group = Kinds.Parse((string)X.Attribute("group"), BuiltInParameterGroup.INVALID);
                return d;
            }
        }
        public object Current
        {
            get
            {
                var set = new CategorySet();
                foreach (var n in ((string)X.Attribute("categories")).Split(new[] { '|' }, StringSplitOptions.RemoveEmptyEntries)) set.Insert(Categories.Find(n));
                return (string)X.Attribute("kind") == "type" ? (Binding)new TypeBinding(set) : new InstanceBinding(set);
            }
        }
    }

    // ---------------------------------------------------------------- families
    public partial class FamilyParameter
    {
        internal readonly XElement x;
        readonly FamilyManager fm;
        internal FamilyParameter(FamilyManager fm, XElement x) { this.fm = fm; this.x = x; }
        string A(string n) { return (string)x.Attribute(n); }
        public Definition Definition
        {
            get { var d = new InternalDefinition(A("name"), BuiltInParameter.INVALID); d.type = Kinds.Parse(A("datatype"), ParameterType.Text); d.group = Kinds.Parse(A("group"), BuiltInParameterGroup.INVALID); return d; }
        }
        public bool IsShared { get { return A("guid") != null; } }
        public Guid GUID { get { if (!IsShared) throw new Exceptions.InvalidOperationException("The parameter is not shared."); return new Guid(A("guid")); } }
        public bool IsInstance { get { return A("instance") == "true"; } }
        public string Formula { get { return A("formula") ?? ""; } }
        public StorageType StorageType { get { return Kinds.Storage(Definition.ParameterType); } }
        public DisplayUnitType DisplayUnitType
        {
            get { if (StorageType != StorageType.Double) throw new Exceptions.InvalidOperationException("The parameter has no unit."); return fm.doc.GetUnits().GetDisplayUnitType(); }
        }
        public override bool Equals(object o) { var p = o as FamilyParameter; return p != null && p.A("name") == A("name"); }
        public override int GetHashCode() { return (A("name") ?? "").GetHashCode(); }
    }

    public partial class FamilyParameterSet : IEnumerable<FamilyParameter>
    {
        readonly List<FamilyParameter> list;
        internal FamilyParameterSet(List<FamilyParameter> list) { this.list = list; }
        public int Size { get { return list.Count; } }
        public FamilyParameterSetIterator GetEnumerator() { return new FamilyParameterSetIterator(list); }
        IEnumerator<FamilyParameter> IEnumerable<FamilyParameter>.GetEnumerator() { return list.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return list.GetEnumerator(); }
    }
    public partial class FamilyParameterSetIterator : IEnumerator<FamilyParameter>
    {
        readonly List<FamilyParameter> list; int at = -1;
        internal FamilyParameterSetIterator(List<FamilyParameter> list) { this.list = list; }
        public FamilyParameter Current { get { return list[at]; } }
        object IEnumerator.Current { get { return Current; } }
        public bool MoveNext() { return ++at < list.Count; }
        public void Reset() { at = -1; }
        public void Dispose() { }
    }

    public partial class FamilyType
    {
        internal readonly XElement x;
        internal FamilyType(XElement x) { this.x = x; }
        public string Name { get { return (string)x.Attribute("name"); } }
        internal XElement Slot(FamilyParameter p) { return x.Elements("value").FirstOrDefault(v => (string)v.Attribute("name") == (string)p.x.Attribute("name")); }
        object Value(FamilyParameter p) { var s = Slot(p); return s == null ? null : Kinds.Parse(p.StorageType, (string)s.Attribute("value")); }
        public bool HasValue(FamilyParameter p) { return Value(p) != null; }
        public string AsString(FamilyParameter p) { return Value(p) as string; }
        public double? AsDouble(FamilyParameter p) { return Value(p) as double?; }
        public int? AsInteger(FamilyParameter p) { return Value(p) as int?; }
        public ElementId AsElementId(FamilyParameter p) { return Value(p) as ElementId; }
        public string AsValueString(FamilyParameter p) { return Kinds.Text(Value(p)); }
    }

    public partial class FamilyTypeSet : IEnumerable<FamilyType>
    {
        readonly List<FamilyType> list;
        internal FamilyTypeSet(List<FamilyType> list) { this.list = list; }
        public int Size { get { return list.Count; } }
        public IEnumerator<FamilyType> GetEnumerator() { return list.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return list.GetEnumerator(); }
    }

    /// <summary>A family document's parameters and types, kept as children of its Family element.</summary>
    public partial class FamilyManager
    {
        internal readonly Document doc;
        internal FamilyManager(Document doc) { this.doc = doc; }
        Family Owner { get { return doc.OwnerFamily; } }
        List<XElement> Kids { get { return Owner.Children; } }
        List<FamilyType> TypeList { get { return Kids.Where(k => k.Name == "familyType").Select(k => new FamilyType(k)).ToList(); } }
        public FamilyParameterSet Parameters { get { return new FamilyParameterSet(Kids.Where(k => k.Name == "familyParameter").Select(k => new FamilyParameter(this, k)).ToList()); } }
        public FamilyTypeSet Types { get { return new FamilyTypeSet(TypeList); } }
        [System.Runtime.CompilerServices.IndexerName("Parameter")]
        public FamilyParameter this[string name] { get { return Parameters.Cast<FamilyParameter>().FirstOrDefault(p => p.Definition.Name == name); } }
        [System.Runtime.CompilerServices.IndexerName("Parameter")]
        public FamilyParameter this[Guid guid] { get { return Parameters.Cast<FamilyParameter>().FirstOrDefault(p => p.IsShared && p.GUID == guid); } }
        public FamilyType CurrentType
        {
            get { var n = Owner.Attr("currentType"); return TypeList.FirstOrDefault(t => t.Name == n) ?? TypeList.FirstOrDefault(); }
            set { Owner.Attributes["currentType"] = value.Name; }
        }
        public FamilyType NewType(string name)
        {
            doc.CheckModifiable();
            if (TypeList.Any(t => t.Name == name)) throw new ArgumentException("The type " + name + " exists already.");
            var x = new XElement("familyType", new XAttribute("name", name));
            Kids.Add(x);
            var t = new FamilyType(x);
            CurrentType = t;
            return t;
        }
        FamilyParameter Add(string name, Guid? guid, ParameterType type, BuiltInParameterGroup group, bool isInstance)
        {
            doc.CheckModifiable();
            if (this[name] != null) throw new ArgumentException("A parameter named " + name + " exists already in the family.");
            var x = new XElement("familyParameter", new XAttribute("name", name), new XAttribute("datatype", type), new XAttribute("group", group),
                new XAttribute("instance", isInstance ? "true" : "false"));
            if (guid.HasValue) x.Add(new XAttribute("guid", guid.Value.ToString()));
            Kids.Add(x);
            return new FamilyParameter(this, x);
        }
        public FamilyParameter AddParameter(ExternalDefinition d, BuiltInParameterGroup group, bool isInstance)
        {
            if (this[d.GUID] != null) throw new ArgumentException("The shared parameter " + d.Name + " is in the family already.");
            return Add(d.Name, d.GUID, d.ParameterType, group, isInstance);
        }
        public FamilyParameter AddParameter(string name, BuiltInParameterGroup group, ParameterType type, bool isInstance) { return Add(name, null, type, group, isInstance); }
        public void RemoveParameter(FamilyParameter p)
        {
            doc.CheckModifiable();
            foreach (var v in Kids.Where(k => k.Name == "familyType").SelectMany(t => t.Elements("value")).Where(v => (string)v.Attribute("name") == p.Definition.Name).ToList()) v.Remove();
            Kids.RemoveAll(k => k.Name == "familyParameter" && (string)k.Attribute("name") == p.Definition.Name);
        }
        public void RenameParameter(FamilyParameter p, string name)
        {
            doc.CheckModifiable();
            if (p.IsShared) throw new Exceptions.InvalidOperationException("A shared parameter cannot be renamed.");
            if (this[name] != null) throw new ArgumentException("A parameter named " + name + " exists already.");
            foreach (var v in Kids.Where(k => k.Name == "familyType").SelectMany(t => t.Elements("value")).Where(v => (string)v.Attribute("name") == p.Definition.Name)) v.SetAttributeValue("name", name);
            p.x.SetAttributeValue("name", name);
        }
        /// <summary>Turns the parameter into another (a family parameter of the given name, or the shared one), keeping its values.</summary>
        FamilyParameter Replace(FamilyParameter p, string name, Guid? guid, ParameterType type, BuiltInParameterGroup group, bool isInstance)
        {
            doc.CheckModifiable();
            if (this[name] != null && this[name] != p) throw new ArgumentException("A parameter named " + name + " exists already.");
            foreach (var v in Kids.Where(k => k.Name == "familyType").SelectMany(t => t.Elements("value")).Where(v => (string)v.Attribute("name") == p.Definition.Name)) v.SetAttributeValue("name", name);
            p.x.SetAttributeValue("name", name); p.x.SetAttributeValue("guid", guid.HasValue ? guid.Value.ToString() : null);
            p.x.SetAttributeValue("datatype", type); p.x.SetAttributeValue("group", group); p.x.SetAttributeValue("instance", isInstance ? "true" : "false");
            return p;
        }
        public FamilyParameter ReplaceParameter(FamilyParameter p, string name, BuiltInParameterGroup group, bool isInstance)
        {
            return Replace(p, name, null, p.Definition.ParameterType, group, isInstance);
        }
        public FamilyParameter ReplaceParameter(FamilyParameter p, ExternalDefinition d, BuiltInParameterGroup group, bool isInstance)
        {
            if (p.Definition.ParameterType != d.ParameterType) throw new ArgumentException("The data types of " + p.Definition.Name + " and " + d.Name + " differ.");
            return Replace(p, d.Name, d.GUID, d.ParameterType, group, isInstance);
        }
        public void MakeInstance(FamilyParameter p) { doc.CheckModifiable(); p.x.SetAttributeValue("instance", "true"); }
        public void MakeType(FamilyParameter p) { doc.CheckModifiable(); p.x.SetAttributeValue("instance", "false"); }
        public void SetFormula(FamilyParameter p, string formula)
        {
            doc.CheckModifiable();
            // A formula may name only parameters of the family (and numbers, operators, functions).
            foreach (System.Text.RegularExpressions.Match m in System.Text.RegularExpressions.Regex.Matches(formula ?? "", "[A-Za-z_][A-Za-z0-9_ ]*"))
            {
                var word = m.Value.Trim();
                if (word.Length > 0 && this[word] == null && !new[] { "if", "and", "or", "not", "sqrt", "abs", "round", "pi", "sin", "cos", "tan", "mm", "ft", "in" }.Contains(word.ToLowerInvariant()) && !formula.Contains("\""))
                    throw new Exceptions.InvalidOperationException("The formula names an unknown parameter: " + word);
            }
            p.x.SetAttributeValue("formula", string.IsNullOrEmpty(formula) ? null : formula);
        }
        void SetValue(FamilyParameter p, StorageType s, object value)
        {
            doc.CheckModifiable();
            if (p.StorageType != s) throw new ArgumentException("The parameter " + p.Definition.Name + " holds " + p.StorageType + ", not " + s + ".");
            var t = CurrentType;
            if (t == null) throw new Exceptions.InvalidOperationException("The family has no current type.");
            var slot = t.Slot(p);
            if (slot == null) t.x.Add(slot = new XElement("value", new XAttribute("name", p.Definition.Name)));
            slot.SetAttributeValue("value", Kinds.Text(value));
        }
        public void Set(FamilyParameter p, string value) { SetValue(p, StorageType.String, value); }
        public void Set(FamilyParameter p, double value) { SetValue(p, StorageType.Double, value); }
        public void Set(FamilyParameter p, int value) { SetValue(p, StorageType.Integer, value); }
        public void Set(FamilyParameter p, ElementId value) { SetValue(p, StorageType.ElementId, value); }
    }

    public partial class Document
    {
        BindingMap bindings;
        public BindingMap ParameterBindings { get { return bindings ?? (bindings = new BindingMap(this)); } }
        public FamilyManager FamilyManager { get { return IsFamilyDocument ? new FamilyManager(this) : null; } }
        /// <summary>A family document's own Family element (made when the file has none).</summary>
        public Family OwnerFamily
        {
            get
            {
                if (!IsFamilyDocument) return null;
                return AllElements.OfType<Family>().FirstOrDefault() ?? Insert(new Family(), nextId, Path.GetFileNameWithoutExtension(Title), null);
            }
        }

        /// <summary>Opens the family for editing: a family document holding a copy of the family's parameters and types.</summary>
        public Document EditFamily(Family family)
        {
            if (IsFamilyDocument || family == null) throw new ArgumentException("EditFamily needs a family of a project.");
            if (IsModifiable) throw new Exceptions.InvalidOperationException("EditFamily cannot be called while a transaction is open.");
            var fam = new Document { Application = Application, IsFamilyDocument = true, Title = family.Name + ".rfa" };
            var copy = fam.Insert(new Family(), 1, family.Name, null);
            foreach (var c in family.Children) copy.Children.Add(new XElement(c));
            if (!copy.Children.Any(c => c.Name == "familyType"))
                foreach (var s in AllElements.OfType<FamilySymbol>().Where(s => s.Family == family)) copy.Children.Add(new XElement("familyType", new XAttribute("name", s.Name)));
            fam.IsModified = false;
            return fam;
        }

        /// <summary>Loads this family document into the project: the project's Family takes its parameters and types, and the family's
        /// types (symbols) and instances get its type and instance parameters (values of types overwritten only if the options say so).</summary>
        public Family LoadFamily(Document project, IFamilyLoadOptions options)
        {
            if (!IsFamilyDocument) throw new ArgumentException("Only a family document can be loaded.");
            var own = OwnerFamily;
            var family = project.AllElements.OfType<Family>().FirstOrDefault(f => f.Name == own.Name);
            bool overwrite = false;
            if (family != null && !options.OnFamilyFound(true, out overwrite)) return family;
            if (family == null) family = project.Insert(new Family(), project.nextId, own.Name, null);
            family.Children.Clear();
            foreach (var c in own.Children) family.Children.Add(new XElement(c));
            var fm = FamilyManager;
            foreach (var t in fm.Types.Cast<FamilyType>())
            {
                var symbol = project.AllElements.OfType<FamilySymbol>().FirstOrDefault(s => s.Family == family && s.Name == t.Name);
                if (symbol == null)
                {
                    symbol = project.Insert(new FamilySymbol(), project.nextId, t.Name, null);
                    symbol.Attributes["family"] = family.Id.IntegerValue.ToString();
                }
                var instances = project.AllElements.OfType<FamilyInstance>().Where(i => i.TypeId == symbol.Id).ToList();
                foreach (FamilyParameter p in fm.Parameters)
                    foreach (var target in p.IsInstance ? instances.Cast<Element>() : new Element[] { symbol })
                    {
                        var existing = target.get_Parameter(p.Definition.Name);
                        var value = t.HasValue(p) ? Kinds.Parse(p.StorageType, t.AsValueString(p)) : null;
                        if (existing == null)
                        {
                            var np = target.AddParameter(p.Definition.Name, BuiltInParameter.INVALID, p.StorageType, value, p.Formula != "");
                            np.IsShared = p.IsShared; np.guid = p.IsShared ? p.GUID.ToString() : null;
                            np.Definition.type = p.Definition.ParameterType; np.Definition.group = p.Definition.ParameterGroup;
                        }
                        else if ((overwrite || existing.Value == null) && !p.IsInstance) existing.Value = value;
                    }
            }
            project.IsModified = true;
            return family;
        }

        /// <summary>Loads a family file (a family document's model file) into this project through the load options.</summary>
        public bool LoadFamily(string filename, IFamilyLoadOptions familyLoadOptions, out Family family)
        {
            CheckModifiable();
            var familyDoc = Application.OpenDocumentFile(filename);
            family = familyDoc.LoadFamily(this, familyLoadOptions);
            familyDoc.Close(false);
            return true;
        }

        /// <summary>Saves the document to its file (the model-file XML).</summary>
        public void Save()
        {
            if (string.IsNullOrEmpty(PathName)) throw new Exceptions.InvalidOperationException("The document has never been saved.");
            StandIn.ModelFile.Save(this).Save(PathName);
            IsModified = false;
        }
        public bool Close(bool saveModified)
        {
            if (IsModifiable) throw new Exceptions.InvalidOperationException("The document has an open transaction.");
            if (saveModified && IsModified && !string.IsNullOrEmpty(PathName)) Save();
            if (Application != null) Application.Documents.Erase(this);
            return true;
        }
        public bool Close() { return Close(true); }
    }

    public partial class DocumentSet
    {
        public bool Erase(Document d) { return list.Remove(d); }
    }

    public partial class Wall
    {
        /// <summary>A straight wall on the level (category Walls); the project's Walls bindings give it their parameters.</summary>
        public static Wall Create(Document doc, Curve curve, ElementId levelId, bool structural)
        {
            var w = doc.AddElement(new Wall(), "Basic Wall", BuiltInCategory.OST_Walls);
            w.LevelId = levelId;
            w.location = new LocationCurve { owner = w, curve = curve };
            BindingMap.ApplyAll(doc, w);
            return w;
        }
    }

    // ---------------------------------------------------------------- schedules
    /// <summary>A schedule: attribute scheduleCategory (the category it lists), fields = ids of SharedParameterElements
    /// (or of other elements named after parameters), separated by spaces; attribute revision="true" for revision schedules.</summary>
    public partial class ViewSchedule : View
    {
        public ScheduleDefinition Definition { get { return new ScheduleDefinition(this); } }
        internal IEnumerable<Element> ShownElements()
        {
            var cat = Attr("scheduleCategory");
            return Document.AllElements.Where(e => !(e is ElementType) && !(e is View) && !(e is Family) && e.Category != null && cat != null && Categories.Find(cat).Name == e.Category.Name);
        }
    }
    public partial class ScheduleFieldId
    {
        internal ScheduleFieldId(int i) { IntegerValue = i; }
        public int IntegerValue { get; }
    }
    public partial class ScheduleDefinition
    {
        readonly ViewSchedule view;
        internal ScheduleDefinition(ViewSchedule view) { this.view = view; }
        internal List<ElementId> Ids { get { return (view.Attr("fields") ?? "").Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries).Select(s => new ElementId(int.Parse(s))).ToList(); } }
        public IList<ScheduleFieldId> GetFieldOrder() { return Enumerable.Range(0, Ids.Count).Select(i => new ScheduleFieldId(i)).ToList(); }
        public ScheduleField GetField(ScheduleFieldId id) { return new ScheduleField(view, Ids[id.IntegerValue]); }
        public ScheduleField GetField(int index) { return new ScheduleField(view, Ids[index]); }
    }
    public partial class ScheduleField
    {
        readonly ViewSchedule view;
        internal ScheduleField(ViewSchedule view, ElementId parameterId) { this.view = view; ParameterId = parameterId; }
        public ElementId ParameterId { get; }
        public string GetName() { var e = view.Document.GetElement(ParameterId); return e == null ? "" : e.Name; }
        public SchedulableField GetSchedulableField() { return new SchedulableField(ParameterId); }
    }
    public partial class SchedulableField
    {
        internal SchedulableField(ElementId id) { ParameterId = id; }
        public ElementId ParameterId { get; }
    }
}

namespace Autodesk.Revit.Creation
{
    public partial class Application
    {
        public CategorySet NewCategorySet() { return new CategorySet(); }
        public InstanceBinding NewInstanceBinding(CategorySet categories) { return new InstanceBinding(categories); }
        public TypeBinding NewTypeBinding(CategorySet categories) { return new TypeBinding(categories); }
    }
}

namespace Autodesk.Revit.ApplicationServices
{
    public partial class Application
    {
        public string SharedParametersFilename { get; set; } = "";
        /// <summary>Reads the shared parameter file named by SharedParametersFilename (Nothing when there is none or it is not one).</summary>
        public DefinitionFile OpenSharedParameterFile()
        {
            if (string.IsNullOrEmpty(SharedParametersFilename) || !File.Exists(SharedParametersFilename)) return null;
            var text = File.ReadAllText(SharedParametersFilename);
            if (text.Trim().Length > 0 && !text.Contains("*PARAM")) return null;
            return new DefinitionFile(SharedParametersFilename);
        }
        /// <summary>Opens a project or family file (the model-file XML; a .rfa is a family).</summary>
        public Document OpenDocumentFile(string path)
        {
            var doc = StandIn.ModelFile.Load(path, this);
            doc.PathName = path;
            if (path.EndsWith(".rfa", StringComparison.OrdinalIgnoreCase)) doc.IsFamilyDocument = true;
            return doc;
        }
    }
}
