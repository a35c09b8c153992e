// Stand-in for Revit's members that Space And Zone Tools and the family parameter fixer call (RevitAPI.dll): rooms' and
// spaces' limits and energy properties (kept as attributes of the model file's element, e.g. BaseOffset="0.5"), spaces
// made on levels (NewSpace at a point takes the box of the room there, in this model or a linked one; NewSpaces2 makes
// one per room box of the level without a space), zones holding spaces (attribute spaces = ids), phases, and a family
// document's extrusions and electrical connectors (elements of the family document).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Xml.Linq;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Architecture;
using Autodesk.Revit.DB.Mechanical;

namespace Autodesk.Revit.DB
{
    public partial class Phase : Element { }
    public partial class Options { public View View { get; set; } }
    public partial class Plane { internal Plane(XYZ normal, XYZ origin) { Normal = normal; Origin = origin; } public XYZ Normal { get; } public XYZ Origin { get; } }
    public partial class SketchPlane : Element { }
    public partial class CurveArray : List<Curve> { public void Append(Curve c) { Add(c); } }
    public partial class CurveArrArray : List<CurveArray> { public void Append(CurveArray c) { Add(c); } }

    /// <summary>An extrusion: the box of its profile's points, from its sketch plane up by its end.</summary>
    public partial class Extrusion : Element
    {
        public new GeometryElement Geometry(Options options) { return get_Geometry(options); }
    }

    /// <summary>A connector: attribute domain, host = the element whose face it sits on; its electrical parameters.</summary>
    public partial class ConnectorElement : Element
    {
        public Domain Domain { get { Domain d; return Enum.TryParse(Attr("domain"), out d) ? d : Domain.DomainUndefined; } }
        public static ConnectorElement CreateElectricalConnector(Document doc, Electrical.ElectricalSystemType type, Reference face)
        {
            var c = doc.AddElement(new ConnectorElement(), "Connector", null);
            c.Attributes["domain"] = Domain.DomainElectrical.ToString();
            c.Attributes["systemType"] = type.ToString();
            c.Attributes["host"] = face.ElementId.IntegerValue.ToString();
            c.AddParameter("Voltage", BuiltInParameter.RBS_ELEC_VOLTAGE, StorageType.Double, 0.0, false);
            c.AddParameter("Number of Poles", BuiltInParameter.RBS_ELEC_NUMBER_OF_POLES, StorageType.Integer, 1, false);
            c.AddParameter("Apparent Load", BuiltInParameter.RBS_ELEC_APPARENT_LOAD, StorageType.Double, 0.0, false);
            c.AddParameter("Motor", BuiltInParameter.RBS_ELEC_MECHANICAL_LOAD_MOTOR, StorageType.Integer, 0, false);
            return c;
        }
    }

    public partial class Family
    {
        /// <summary>The family's category: the family document's category attribute on its Family element.</summary>
        public Category FamilyCategory { get { return Category; } }
    }

    public partial class FamilyManager
    {
        /// <summary>Ties an element's parameter to a family parameter (kept as associated="elementId:parameter" on it).</summary>
        public void AssociateElementParameterToFamilyParameter(Parameter elementParameter, FamilyParameter familyParameter)
        {
            doc.CheckModifiable();
            if (elementParameter == null) throw new ArgumentNullException("elementParameter");
            familyParameter.x.SetAttributeValue("associated", elementParameter.Element.Id.IntegerValue + ":" + elementParameter.Definition.Name);
        }
    }

    public partial class Document
    {
        public Creation.FamilyItemFactory FamilyCreate
        {
            get { if (!IsFamilyDocument) throw new Exceptions.InvalidOperationException("Not a family document."); return new Creation.FamilyItemFactory(this); }
        }
    }

    public partial class Level
    {
        internal static Level Nearest(Document doc, double elevation)
        {
            return doc.AllElements.OfType<Level>().OrderBy(l => Math.Abs(l.Elevation - elevation)).FirstOrDefault();
        }
    }

    /// <summary>What rooms and spaces share: limits and offsets.</summary>
    public partial class Element
    {
        internal double D(string key) { return double.Parse(Attr(key) ?? "0", CultureInfo.InvariantCulture); }
        internal void SetAttr(string key, object value)
        {
            Document.CheckModifiable();
            Attributes[key] = value is double ? ((double)value).ToString("R", CultureInfo.InvariantCulture) : value.ToString();
        }
        internal T E<T>(string key, T otherwise) where T : struct { T v; return Enum.TryParse(Attr(key) ?? "", out v) ? v : otherwise; }
        internal Level LimitLevel
        {
            get { return Document.GetElement(new ElementId(int.Parse(Attr("upperLimit") ?? "-1"))) as Level; }
            set
            {
                if (value != null && value.Document != Document) throw new ArgumentException("The level is not in this document.");
                SetAttr("upperLimit", value == null ? -1 : value.Id.IntegerValue);
            }
        }
    }
}

namespace Autodesk.Revit.DB.Architecture
{
    public partial class Room
    {
        public Level UpperLimit { get { return LimitLevel; } set { LimitLevel = value; } }
        public double BaseOffset { get { return D("BaseOffset"); } set { SetAttr("BaseOffset", value); } }
        public double LimitOffset { get { return D("LimitOffset"); } set { SetAttr("LimitOffset", value); } }
    }
}

namespace Autodesk.Revit.DB.Mechanical
{
    public enum ConditionType { Heated, Cooled, HeatedAndCooled, Unconditioned, Vented, NaturallyVentedOnly }
    public enum SpaceType { kNoSpaceType, kOffice, kConferenceMeetingMultipurpose, kCorridorTransition }
    public enum ReturnAirflowType { Specified, Specified_SupplyAirflow, Calculated }
    public enum LoadDensityUnit { WattsPerSquareFoot, WattsPerSquareMeter }
    public enum OccupancyUnit { AreaperPerson, NumberOfPeople }

    public partial class Space
    {
        public Level UpperLimit { get { return LimitLevel; } set { LimitLevel = value; } }
        public bool IsPointInSpace(XYZ p)
        {
            var b = get_BoundingBox(null);
            return b != null && p.X >= b.Min.X && p.X <= b.Max.X && p.Y >= b.Min.Y && p.Y <= b.Max.Y && p.Z >= b.Min.Z && p.Z <= b.Max.Z;
        }
        public double BaseOffset { get { return D("BaseOffset"); } set { SetAttr("BaseOffset", value); } }
        public double LimitOffset { get { return D("LimitOffset"); } set { SetAttr("LimitOffset", value); } }
        public double CeilingReflectance { get { return D("CeilingReflectance"); } set { SetAttr("CeilingReflectance", value); } }
        public double FloorReflectance { get { return D("FloorReflectance"); } set { SetAttr("FloorReflectance", value); } }
        public double WallReflectance { get { return D("WallReflectance"); } set { SetAttr("WallReflectance", value); } }
        public double DesignCoolingLoad { get { return D("DesignCoolingLoad"); } set { SetAttr("DesignCoolingLoad", value); } }
        public double DesignExhaustAirflow { get { return D("DesignExhaustAirflow"); } set { SetAttr("DesignExhaustAirflow", value); } }
        public double DesignHVACLoadperArea { get { return D("DesignHVACLoadperArea"); } set { SetAttr("DesignHVACLoadperArea", value); } }
        public double DesignOtherLoadperArea { get { return D("DesignOtherLoadperArea"); } set { SetAttr("DesignOtherLoadperArea", value); } }
        public double DesignReturnAirflow { get { return D("DesignReturnAirflow"); } set { SetAttr("DesignReturnAirflow", value); } }
        public double DesignSupplyAirflow { get { return D("DesignSupplyAirflow"); } set { SetAttr("DesignSupplyAirflow", value); } }
        public double LightingCalculationWorkplane { get { return D("LightingCalculationWorkplane"); } set { SetAttr("LightingCalculationWorkplane", value); } }
        public double AreaperPerson { get { return D("AreaperPerson"); } set { SetAttr("AreaperPerson", value); } }
        public double NumberofPeople { get { return D("NumberofPeople"); } set { SetAttr("NumberofPeople", value); } }
        public double DesignPowerLoad { get { return D("DesignPowerLoad"); } set { SetAttr("DesignPowerLoad", value); } }
        public double LatentHeatGainperPerson { get { return D("LatentHeatGainperPerson"); } set { SetAttr("LatentHeatGainperPerson", value); } }
        public double SensibleHeatGainperPerson { get { return D("SensibleHeatGainperPerson"); } set { SetAttr("SensibleHeatGainperPerson", value); } }
        public ConditionType ConditionType { get { return E("ConditionType", ConditionType.HeatedAndCooled); } set { SetAttr("ConditionType", value); } }
        public SpaceType SpaceType { get { return E("SpaceType", SpaceType.kNoSpaceType); } set { SetAttr("SpaceType", value); } }
        public ReturnAirflowType ReturnAirflow { get { return E("ReturnAirflow", ReturnAirflowType.Specified_SupplyAirflow); } set { SetAttr("ReturnAirflow", value); } }
        public LoadDensityUnit LightingLoadUnit { get { return E("LightingLoadUnit", LoadDensityUnit.WattsPerSquareFoot); } set { SetAttr("LightingLoadUnit", value); } }
        public LoadDensityUnit PowerLoadUnit { get { return E("PowerLoadUnit", LoadDensityUnit.WattsPerSquareFoot); } set { SetAttr("PowerLoadUnit", value); } }
        public OccupancyUnit OccupancyUnit { get { return E("OccupancyUnit", OccupancyUnit.AreaperPerson); } set { SetAttr("OccupancyUnit", value); } }
    }

    public partial class SpaceSet : IEnumerable<Space>
    {
        internal readonly List<Space> list = new List<Space>();
        public bool Insert(Space s) { if (list.Contains(s)) return false; list.Add(s); return true; }
        public int Size { get { return list.Count; } }
        public IEnumerator<Space> GetEnumerator() { return list.GetEnumerator(); }
        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() { return list.GetEnumerator(); }
    }

    /// <summary>A zone: attribute spaces = the ids of its spaces; its name is its Name parameter.</summary>
    public partial class Zone : Element
    {
        public override string Name { get { var p = get_Parameter("Name"); return p != null && p.AsString() != null ? p.AsString() : name; } }
        List<int> Ids { get { return (Attr("spaces") ?? "").Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries).Select(int.Parse).ToList(); } }
        public SpaceSet Spaces
        {
            get { var s = new SpaceSet(); foreach (var i in Ids) { var sp = Document.GetElement(new ElementId(i)) as Space; if (sp != null) s.Insert(sp); } return s; }
        }
        public bool AddSpaces(SpaceSet spaces)
        {
            SetAttr("spaces", string.Join(" ", Ids.Union(spaces.Select(s => s.Id.IntegerValue))));
            return true;
        }
    }
}

namespace Autodesk.Revit.Creation
{
    public partial class Application
    {
        public Plane NewPlane(XYZ normal, XYZ origin) { return new Plane(normal, origin); }
    }

    public partial class FamilyItemFactory
    {
        readonly DB.Document doc;
        internal FamilyItemFactory(DB.Document doc) { this.doc = doc; }
        public SketchPlane NewSketchPlane(Plane plane)
        {
            var s = doc.AddElement(new SketchPlane(), "Sketch Plane", null);
            s.location = new LocationPoint { owner = s, point = plane.Origin };
            return s;
        }
        public Extrusion NewExtrusion(bool isSolid, CurveArrArray profile, SketchPlane sketchPlane, double end)
        {
            var pts = profile.SelectMany(a => a).SelectMany(c => new[] { c.GetEndPoint(0), c.GetEndPoint(1) }).ToList();
            var z = ((LocationPoint)sketchPlane.location).point.Z;
            var e = doc.AddElement(new Extrusion(), "Extrusion", null);
            e.box = new BoundingBoxXYZ { Min = new XYZ(pts.Min(p => p.X), pts.Min(p => p.Y), z), Max = new XYZ(pts.Max(p => p.X), pts.Max(p => p.Y), z + end) };
            e.AddParameter("Visible", BuiltInParameter.IS_VISIBLE_PARAM, StorageType.Integer, 1, false);
            return e;
        }
    }

    public partial class Document
    {
        static int NextNumber(DB.Document d) { return d.AllElements.OfType<Space>().Count() + 1; }
        Space MakeSpace(Level level, XYZ at, BoundingBoxXYZ box)
        {
            var s = doc.AddElement(new Space(), "Space", BuiltInCategory.OST_MEPSpaces);
            s.LevelId = level.Id;
            s.location = new LocationPoint { owner = s, point = at };
            s.AddParameter("Number", BuiltInParameter.ROOM_NUMBER, StorageType.String, NextNumber(doc).ToString(), false);
            s.AddParameter("Occupiable", BuiltInParameter.INVALID, StorageType.Integer, 0, false);
            if (box != null) s.box = box;
            BindingMap.ApplyAll(doc, s);
            return s;
        }
        /// <summary>The rooms of this model and of its linked models (moved by their link's place), with their boxes.</summary>
        IEnumerable<Tuple<Room, BoundingBoxXYZ>> RoomBoxes()
        {
            foreach (var r in doc.AllElements.OfType<Room>().Where(r => r.box != null)) yield return Tuple.Create(r, r.box);
            foreach (var link in doc.AllElements.OfType<RevitLinkInstance>())
            {
                var type = doc.GetElement(link.GetTypeId());
                var linked = doc.Application.Documents.FirstOrDefault(d => d != doc && type != null && d.PathName.Contains(type.Name));
                if (linked == null) continue;
                var t = link.GetTotalTransform();
                foreach (var r in linked.AllElements.OfType<Room>().Where(r => r.box != null))
                    yield return Tuple.Create(r, new BoundingBoxXYZ { Min = t.OfPoint(r.box.Min), Max = t.OfPoint(r.box.Max) });
            }
        }
        public Space NewSpace(Level level, UV point)
        {
            var hit = RoomBoxes().FirstOrDefault(rb => point.U >= rb.Item2.Min.X && point.U <= rb.Item2.Max.X && point.V >= rb.Item2.Min.Y && point.V <= rb.Item2.Max.Y);
            var box = hit == null ? null : new BoundingBoxXYZ { Min = new XYZ(hit.Item2.Min.X, hit.Item2.Min.Y, level.Elevation), Max = new XYZ(hit.Item2.Max.X, hit.Item2.Max.Y, level.Elevation + hit.Item2.Max.Z - hit.Item2.Min.Z) };
            return MakeSpace(level, new XYZ(point.U, point.V, level.Elevation), box);
        }
        /// <summary>A space in each room box on the level (nearest level by the box's floor) that has no space yet.</summary>
        public ICollection<ElementId> NewSpaces2(Level level, Phase phase, DB.View view)
        {
            var made = new List<ElementId>();
            foreach (var rb in RoomBoxes().ToList())
            {
                if (Level.Nearest(doc, rb.Item2.Min.Z) != level) continue;
                var c = new XYZ((rb.Item2.Min.X + rb.Item2.Max.X) / 2, (rb.Item2.Min.Y + rb.Item2.Max.Y) / 2, rb.Item2.Min.Z + 0.01);
                if (doc.AllElements.OfType<Space>().Any(s => s.IsPointInSpace(c))) continue;
                var s2 = MakeSpace(level, new XYZ(c.X, c.Y, rb.Item2.Min.Z), rb.Item2);
                if (phase != null) s2.Attributes["phase"] = phase.Id.IntegerValue.ToString();
                made.Add(s2.Id);
            }
            return made;
        }
        public Zone NewZone(Level level, Phase phase)
        {
            var z = doc.AddElement(new Zone(), "Zone", BuiltInCategory.OST_HVAC_Zones);
            z.LevelId = level.Id;
            if (phase != null) z.Attributes["phase"] = phase.Id.IntegerValue.ToString();
            z.AddParameter("Name", BuiltInParameter.INVALID, StorageType.String, "Zone " + doc.AllElements.OfType<Zone>().Count(), false);
            return z;
        }
    }
}
