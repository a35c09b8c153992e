// Stand-in for Revit's members that Space And Zone Tools and the family parameter fixer call (RevitAPI.dll): zones holding
// spaces (attribute spaces = ids; the zone's name is its Name parameter), and a family document's extrusions and
// electrical connectors (elements of the family document).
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

    public partial class FamilyManager
    {
        /// <summary>Ties an element's parameter to a family parameter (kept as associated="elementId:parameter" on it).</summary>
        public void AssociateElementParameterToFamilyParameter(Parameter elementParameter, FamilyParameter familyParameter)
        {
            doc.CheckModifiable();
            if (elementParameter == null) throw new ArgumentNullException("elementParameter");
            // A null familyParameter fails here with a NullReferenceException, whereas Revit takes
            // null as removing the element parameter's association.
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

}

namespace Autodesk.Revit.DB.Mechanical
{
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
            Document.CheckModifiable();
            Attributes["spaces"] = string.Join(" ", Ids.Union(spaces.Select(s => s.Id.IntegerValue)));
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
            // isSolid is ignored, so a void extrusion comes out the same as a solid one, unlike
            // Revit, where false makes a void form.
            e.box = new BoundingBoxXYZ { Min = new XYZ(pts.Min(p => p.X), pts.Min(p => p.Y), z), Max = new XYZ(pts.Max(p => p.X), pts.Max(p => p.Y), z + end) };
            e.AddParameter("Visible", BuiltInParameter.IS_VISIBLE_PARAM, StorageType.Integer, 1, false);
            return e;
        }
    }

    public partial class Document
    {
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
