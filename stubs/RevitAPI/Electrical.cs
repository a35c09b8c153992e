// Stand-in for Revit's electrical members (RevitAPI.dll) that the circuit, home-run and tag tools call:
// ElectricalSystem (circuit data from its parameters, members from its "members" attribute, NewWires, SelectPanel,
// Add/RemoveFromCircuit), MEPModel, connectors (a family instance with elec="true" has one electrical connector; a
// wire's two ends are its "ends" attribute, ids of what each end joins, 0 = free), tags (NewTag, sized from the tag
// type's width/height at 1/8" scale), and Document.LoadFamily of a family file (XML: <family category=".."><symbol
// name=".." width=".." height=".."/></family>; the family takes the file's name, as Revit does).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Xml.Linq;
using Autodesk.Revit.DB.Electrical;

namespace Autodesk.Revit.DB
{
    public enum Domain { DomainUndefined, DomainHvac, DomainElectrical, DomainPiping, DomainCableTrayConduit }
    public enum TagMode { TM_ADDBY_CATEGORY, TM_ADDBY_MULTICATEGORY, TM_ADDBY_MATERIAL }
    public enum TagOrientation { Horizontal, Vertical }

    public partial class Connector
    {
        internal Element owner; internal int end = -1;   // end >= 0: that end of a wire
        public Element Owner { get { return owner; } }
        /// <summary>
        /// Every connector reports the electrical domain in this stub, unlike Revit, where a duct
        /// or pipe connector reports its HVAC or piping domain.
        /// </summary>
        public Domain Domain { get { return Domain.DomainElectrical; } }
        internal Wire W { get { return owner as Wire; } }
        public bool IsConnected { get { return AllRefs.Size > 0; } }
        public ConnectorSet AllRefs
        {
            get
            {
                if (W != null)
                {
                    var e = owner.Document.GetElement(new ElementId(W.Ends[end]));
                    return new ConnectorSet(e == null ? new Connector[0] : new[] { new Connector { owner = e } });
                }
                return new ConnectorSet(owner.Document.AllElements.OfType<Wire>().SelectMany(w => Enumerable.Range(0, 2)
                    .Where(i => w.Ends[i] == owner.Id.IntegerValue).Select(i => new Connector { owner = w, end = i })));
            }
        }
        public void DisconnectFrom(Connector other)
        {
            owner.Document.CheckModifiable();
            var w = W ?? other.W; var i = W != null ? end : other.end;
            var ends = w.Ends; ends[i] = 0;
            w.Attributes["ends"] = ends[0] + " " + ends[1];
        }
    }

    public partial class ConnectorSet : IEnumerable<Connector>
    {
        readonly List<Connector> list;
        internal ConnectorSet(IEnumerable<Connector> items) { list = items.ToList(); }
        public int Size { get { return list.Count; } }
        public bool IsEmpty { get { return list.Count == 0; } }
        public IEnumerator<Connector> GetEnumerator() { return list.GetEnumerator(); }
        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() { return list.GetEnumerator(); }
    }

    public partial class ConnectorManager
    {
        readonly Element owner;
        internal ConnectorManager(Element owner) { this.owner = owner; }
        public ConnectorSet Connectors
        {
            get
            {
                if (owner is Wire) return new ConnectorSet(new[] { 0, 1 }.Select(i => new Connector { owner = owner, end = i }));
                return new ConnectorSet(owner.Attr("elec") == "true" ? new[] { new Connector { owner = owner } } : new Connector[0]);
            }
        }
        public ConnectorSet UnusedConnectors { get { return new ConnectorSet(Connectors.Where(c => !c.IsConnected)); } }
    }

    public partial class MEPModel
    {
        readonly FamilyInstance fi;
        internal MEPModel(FamilyInstance fi) { this.fi = fi; }
        public ConnectorManager ConnectorManager { get { return new ConnectorManager(fi); } }
        /// <summary>The circuits whose members hold the instance; Nothing when it has no electrical connector.</summary>
        public ElectricalSystemSet ElectricalSystems
        {
            get
            {
                if (fi.Attr("elec") != "true") return null;
                return new ElectricalSystemSet(fi.Document.AllElements.OfType<ElectricalSystem>().Where(s => s.MemberIds.Contains(fi.Id.IntegerValue)));
            }
        }
    }

    public partial class FamilyInstance
    {
        public MEPModel MEPModel { get { return new MEPModel(this); } }
    }

    public partial class Document
    {
        /// <summary>Loads the family file as a family with its symbols; False when a family of that name is loaded.</summary>
        public bool LoadFamily(string filename)
        {
            CheckModifiable();
            var name = filename.Split('\\', '/').Last();
            if (name.EndsWith(".rfa", StringComparison.OrdinalIgnoreCase)) name = name.Substring(0, name.Length - 4);
            if (AllElements.OfType<Family>().Any(f => f.Name == name)) return false;
            // The family file is read as XML text here, unlike Revit, which loads a binary .rfa
            // family file.
            var x = XElement.Parse(System.IO.File.ReadAllText(filename));
            var cat = Categories.Find((string)x.Attribute("category")).BuiltInCategory;
            var fam = AddElement(new Family(), name, cat);
            foreach (var s in x.Elements("symbol"))
            {
                var sym = AddElement(new FamilySymbol(), (string)s.Attribute("name"), cat);
                sym.Attributes["family"] = fam.Id.IntegerValue.ToString();
                foreach (var a in s.Attributes().Where(a => a.Name != "name")) sym.Attributes[a.Name.LocalName] = a.Value;
            }
            return true;
        }
    }

    public partial class IndependentTag
    {
        /// <summary>Any tag type of the tag's category is valid; the tag's box takes the new type's size.</summary>
        public new void ChangeTypeId(ElementId typeId)
        {
            Document.CheckModifiable();
            var sym = Document.GetElement(typeId) as FamilySymbol;
            if (sym == null || sym.Category == null || !sym.Category.Equals(Category)) throw new ArgumentException("The type is not valid for this element.");
            TypeId = typeId;
            var view = Document.GetElement(OwnerViewId) as View;
            Func<string, double> size = k => double.Parse(sym.Attr(k) ?? "0", CultureInfo.InvariantCulture) * (view == null ? 1 : view.Scale / 96.0);
            var p = LocationXYZ; var h = new XYZ(size("width") / 2, size("height") / 2, 0);
            box = new BoundingBoxXYZ { Min = p.Subtract(h), Max = p.Add(h) };
            boxAt = p;
        }
    }
}

namespace Autodesk.Revit.Creation
{
    using Autodesk.Revit.DB;

    public partial class Document
    {
        /// <summary>
        /// Only these three element categories can be tagged in this stub, while Revit tags many
        /// more categories, each with its own tag category.
        /// </summary>
        static readonly Dictionary<BuiltInCategory, BuiltInCategory> TagCategory = new Dictionary<BuiltInCategory, BuiltInCategory>
        {
            { BuiltInCategory.OST_LightingFixtures, BuiltInCategory.OST_LightingFixtureTags },
            { BuiltInCategory.OST_ElectricalFixtures, BuiltInCategory.OST_ElectricalFixtureTags },
            { BuiltInCategory.OST_MechanicalEquipment, BuiltInCategory.OST_MechanicalEquipmentTags },
        };
        /// <summary>A tag of the element in the view at the point, of the first loaded tag type of its category.</summary>
        public IndependentTag NewTag(View view, Element element, bool addLeader, TagMode mode, TagOrientation orientation, XYZ point)
        {
            // The addLeader, mode and orientation arguments are ignored here, while Revit uses
            // them to draw a leader, choose between category, multi-category or material tagging,
            // and set the tag's orientation.
            BuiltInCategory tagCat;
            if (element.Category == null || !TagCategory.TryGetValue(element.Category.BuiltInCategory, out tagCat))
                throw new ArgumentException("The element cannot be tagged by category.");
            var type = doc.AllElements.OfType<FamilySymbol>().FirstOrDefault(s => s.Category != null && s.Category.BuiltInCategory == tagCat);
            if (type == null) throw new Exceptions.InvalidOperationException("No tag type of " + Categories.Get(tagCat).Name + " is loaded.");
            var tag = doc.AddElement(new IndependentTag(), "", tagCat);
            tag.OwnerViewId = view.Id;
            tag.Attributes["tagged"] = element.Id.IntegerValue.ToString();
            tag.location = new LocationPoint { owner = tag, point = point };
            tag.TypeId = type.Id;
            tag.ChangeTypeId(type.Id);
            return tag;
        }
    }
}

namespace Autodesk.Revit.DB.Electrical
{
    public enum ElectricalSystemType { UndefinedSystemType, Data, PowerCircuit, Telephone, Security, FireAlarm, NurseCall, Controls, Communication, PowerBalanced, PowerUnBalanced }
    public enum WiringType { Chamfer, Arc }

    public partial class WireType : ElementType { }

    public partial class ElectricalSystemSet : IEnumerable<ElectricalSystem>
    {
        readonly List<ElectricalSystem> list;
        internal ElectricalSystemSet(IEnumerable<ElectricalSystem> items) { list = items.ToList(); }
        public int Size { get { return list.Count; } }
        public bool IsEmpty { get { return list.Count == 0; } }
        public IEnumerator<ElectricalSystem> GetEnumerator() { return list.GetEnumerator(); }
        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() { return list.GetEnumerator(); }
    }

    public partial class Wire
    {
        internal int[] Ends { get { return (Attr("ends") ?? "0 0").Split(' ').Select(int.Parse).ToArray(); } }
        public ConnectorManager ConnectorManager { get { return new ConnectorManager(this); } }
    }

    /// <summary>A circuit: its data are its parameters (Rating, Load Name, Circuit Number, Voltage, ...).</summary>
    public partial class ElectricalSystem
    {
        Parameter P(string name) { return get_Parameter(name); }
        double D(string name) { var p = P(name); return p == null ? 0 : p.StorageType == StorageType.Double ? p.AsDouble() : p.AsInteger(); }
        string S(string name) { var p = P(name); return p == null ? "" : p.AsValueString() ?? ""; }
        void Set(string name, object value)
        {
            var p = P(name) ?? AddParameter(name, BuiltInParameter.INVALID, value is double ? StorageType.Double : StorageType.String, null, false);
            Document.CheckModifiable();
            p.Value = value;
        }

        public ElectricalSystemType SystemType
        {
            get { ElectricalSystemType t; return Enum.TryParse(Attr("systemType") ?? "PowerCircuit", out t) ? t : ElectricalSystemType.UndefinedSystemType; }
        }
        public double Rating { get { return D("Rating"); } set { Set("Rating", value); } }
        public string LoadName { get { return S("Load Name"); } set { Set("Load Name", value); } }
        public string CircuitNumber { get { return P("Circuit Number") == null ? "<unnamed>" : S("Circuit Number"); } }
        public double Voltage { get { return D("Voltage"); } }
        public int PolesNumber { get { return (int)D("Number of Poles"); } }
        public double ApparentLoad { get { return D("Apparent Load"); } }
        public double ApparentLoadPhaseA { get { return D("Apparent Load Phase A"); } }
        public double ApparentLoadPhaseB { get { return D("Apparent Load Phase B"); } }
        public double ApparentLoadPhaseC { get { return D("Apparent Load Phase C"); } }
        public string LoadClassifications { get { return S("Load Classification"); } }
        public double Length { get { return D("Length"); } }
        public double VoltageDrop { get { return D("Voltage Drop"); } }
        public string WireSizeString { get { return S("Wire Size"); } }
        public int RunsNumber { get { return (int)D("Number of Runs"); } }
        public int HotConductorsNumber { get { return (int)D("Number of Hot Conductors"); } }
        public int NeutralConductorsNumber { get { return (int)D("Number of Neutral Conductors"); } }
        public int GroundConductorsNumber { get { return (int)D("Number of Ground Conductors"); } }
        public WireType WireType { get { return Document.GetElement(new ElementId(int.Parse(Attr("wireType") ?? "-1"))) as WireType; } }
        /// <summary>The panel (attribute panel = its id).</summary>
        public FamilyInstance BaseEquipment { get { return Document.GetElement(new ElementId(int.Parse(Attr("panel") ?? "-1"))) as FamilyInstance; } }

        internal List<int> MemberIds
        {
            get { return (Attr("members") ?? "").Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries).Select(int.Parse).ToList(); }
            set { Document.CheckModifiable(); Attributes["members"] = string.Join(" ", value); }
        }
        public ElementSet Elements
        {
            get { var set = new ElementSet(); foreach (var id in MemberIds) { var e = Document.GetElement(new ElementId(id)); if (e != null) set.Insert(e); } return set; }
        }
        public void RemoveFromCircuit(ElementSet components)
        {
            if (components.Any(c => !MemberIds.Contains(c.Id.IntegerValue))) throw new ArgumentException("An element is not in the circuit.");
            MemberIds = MemberIds.Where(id => !components.Any(c => c.Id.IntegerValue == id)).ToList();
        }
        /// <summary>Adds the instances; False (nothing added) when one has no electrical connector.</summary>
        public bool AddToCircuit(ElementSet components)
        {
            if (components.Any(c => c.Attr("elec") != "true")) return false;
            MemberIds = MemberIds.Union(components.Select(c => c.Id.IntegerValue)).ToList();
            return true;
        }
        /// <summary>Puts the circuit on the panel (an electrical equipment instance): its panel and Panel parameter.</summary>
        public void SelectPanel(FamilyInstance panel)
        {
            if (panel.Category == null || panel.Category.BuiltInCategory != BuiltInCategory.OST_ElectricalEquipment)
                throw new ArgumentException("The element is not a panel.");
            Set("Panel", panel.Name);
            Attributes["panel"] = panel.Id.IntegerValue.ToString();
        }

        /// <summary>Wires in the view from member to member in circuit order, and a home run (free end) from the
        /// last member halfway to the panel.</summary>
        public ElementSet NewWires(View view, WiringType wiringType)
        {
            Document.CheckModifiable();
            var wires = new ElementSet();
            var pts = Elements.Where(e => e.LocationXYZ != null).ToList();
            Action<XYZ, XYZ, int, int> wire = (a, b, e0, e1) =>
            {
                var w = Document.AddElement(new Wire(), "Wire", BuiltInCategory.OST_Wire);
                w.OwnerViewId = view.Id;
                w.location = new LocationCurve { owner = w, curve = Line.CreateBound(a, b) };
                w.Attributes["ends"] = e0 + " " + e1;
                w.Attributes["wiringType"] = wiringType.ToString();
                wires.Insert(w);
            };
            for (int i = 0; i + 1 < pts.Count; i++)
                wire(pts[i].LocationXYZ, pts[i + 1].LocationXYZ, pts[i].Id.IntegerValue, pts[i + 1].Id.IntegerValue);
            var panel = BaseEquipment == null ? null : BaseEquipment.LocationXYZ;
            if (pts.Count > 0 && panel != null)
            {
                var last = pts[pts.Count - 1];
                wire(last.LocationXYZ, last.LocationXYZ.Add(panel).Multiply(0.5), last.Id.IntegerValue, 0);
            }
            return wires;
        }
    }
}

namespace Autodesk.Revit.UI.Selection
{
    using DB = Autodesk.Revit.DB;

    /// <summary>Adding to or clearing the selection set writes through to the host's selection.</summary>
    public partial class SelElementSet
    {
        internal DB.Document doc;
        public void Add(DB.Element e) { if (Insert(e) && doc != null) doc.SelectedIds.Add(e.Id); }
        public new void Clear() { base.Clear(); if (doc != null) doc.SelectedIds.Clear(); }
    }
}

// Members other issues' tools call as well (they may stand twice once branches meet; keep one copy).
namespace Autodesk.Revit.DB
{
    public abstract partial class Curve
    {
        public XYZ EndPoint(int index) { return GetEndPoint(index); }
    }
    public partial class LogicalOrFilter : ElementFilter
    {
        readonly ElementFilter a, b;
        public LogicalOrFilter(ElementFilter a, ElementFilter b) { this.a = a; this.b = b; }
        internal override bool Passes(Element e) { return a.Passes(e) || b.Passes(e); }
    }
    // View.Scale, Document.Create and Creation.Document's constructor: one copy, in Drafting.cs.
}
