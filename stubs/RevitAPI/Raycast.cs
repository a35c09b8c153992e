// Stand-in for Revit's ray casting and placement members (RevitAPI.dll) that the ray cast tools call: rays
// (ReferenceIntersector, FindReferencesWithContextByDirection) hit the faces of the elements' bounding boxes;
// face references, UV points and triangulation of those box faces; Creation.Document's NewFamilyInstance (face-
// and host-based), NewRoomTag, NewReferencePlane; link instances; point picks with snaps.
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.Revit.DB.Architecture;

namespace Autodesk.Revit.DB
{
    public partial class XYZ
    {
        public static XYZ operator -(XYZ a) { return a.Negate(); }
        public double AngleTo(XYZ o) { return Math.Acos(Math.Max(-1, Math.Min(1, Normalize().DotProduct(o.Normalize())))); }
    }

    public abstract partial class Curve
    {
        /// <summary>
        /// Gives the exact Length, where Revit's property may be an approximation.
        /// </summary>
        public double ApproximateLength { get { return Length; } }
    }

    public abstract partial class Location
    {
        public bool Move(XYZ translation)
        {
            var lp = this as LocationPoint;
            return lp != null ? lp.Move(translation) : ((LocationCurve)this).Move(translation);
        }
    }

    public partial class Reference
    {
        internal int faceIndex = -1;
        public UV UVPoint { get; internal set; }
    }

    public partial class ReferenceWithContext
    {
        readonly Reference reference;
        internal ReferenceWithContext(Reference r, double proximity) { reference = r; Proximity = proximity; }
        public Reference GetReference() { return reference; }
        public double Proximity { get; }
    }

    public enum FindReferenceTarget { Element, Mesh, Edge, Curve, Face, All }

    public partial class ReferenceIntersector
    {
        readonly ElementFilter filter;
        readonly View3D view;
        public ReferenceIntersector(View3D view) { this.view = view; }
        /// <summary>
        /// The target argument is ignored in this stub, so every hit is a face of an element's
        /// bounding box; Revit returns the kind of reference that FindReferenceTarget names.
        /// </summary>
        public ReferenceIntersector(ElementFilter filter, FindReferenceTarget target, View3D view) { this.filter = filter; this.view = view; }
        /// <summary>
        /// Hits come from bounding boxes, not real geometry, and the view is used only to reach its
        /// document, so hidden elements are still found; Revit intersects actual geometry and only
        /// what the 3D view shows.
        /// </summary>
        public IList<ReferenceWithContext> Find(XYZ origin, XYZ direction) { return Raycast.Hits(view.Document, origin, direction, filter); }
        public ReferenceWithContext FindNearest(XYZ origin, XYZ direction) { return Find(origin, direction).FirstOrDefault(); }
    }

    public partial class Document
    {
        /// <summary>
        /// The view argument is ignored here, unlike Revit, which only reports elements visible in
        /// that 3D view.
        /// </summary>
        public IList<ReferenceWithContext> FindReferencesWithContextByDirection(XYZ origin, XYZ direction, View3D view)
        {
            return Raycast.Hits(this, origin, direction, null);
        }
    }

    static class Raycast
    {
        /// <summary>Every face of an element's box the ray meets ahead of its origin, nearest first.</summary>
        internal static IList<ReferenceWithContext> Hits(Document doc, XYZ o, XYZ d, ElementFilter filter)
        {
            var hits = new List<ReferenceWithContext>();
            foreach (var e in doc.AllElements)
            {
                if (e is View || e is ElementType || e is Room || e is Mechanical.Space || e is Instance || (filter != null && !filter.Passes(e))) continue;
                var b = e.get_BoundingBox(null);
                if (b == null || b.Min.IsAlmostEqualTo(b.Max)) continue;
                double tIn = double.NegativeInfinity, tOut = double.PositiveInfinity; int fIn = -1, fOut = -1; bool miss = false;
                for (int a = 0; a < 3 && !miss; a++)
                {
                    if (Math.Abs(d[a]) < 1e-12) { miss = o[a] < b.Min[a] - 1e-9 || o[a] > b.Max[a] + 1e-9; continue; }
                    double t1 = (b.Min[a] - o[a]) / d[a], t2 = (b.Max[a] - o[a]) / d[a];
                    int f1 = a * 2, f2 = a * 2 + 1;
                    if (t1 > t2) { var t = t1; t1 = t2; t2 = t; var f = f1; f1 = f2; f2 = f; }
                    if (t1 > tIn) { tIn = t1; fIn = f1; }
                    if (t2 < tOut) { tOut = t2; fOut = f2; }
                }
                if (miss || tIn > tOut + 1e-9) continue;
                foreach (var hit in new[] { Tuple.Create(tIn, fIn), Tuple.Create(tOut, fOut) }.Distinct())
                    if (hit.Item1 >= -1e-9 && hit.Item2 >= 0)
                    {
                        var p = o.Add(d.Multiply(hit.Item1));
                        var face = (PlanarFace)e.GetGeometryObjectFromReference(new Reference(e) { faceIndex = hit.Item2 });
                        hits.Add(new ReferenceWithContext(new Reference(e) { faceIndex = hit.Item2, GlobalPoint = p, UVPoint = face.UVOf(p) }, hit.Item1));
                    }
            }
            return hits.OrderBy(h => h.Proximity).ToList();
        }
    }

    public abstract partial class Face
    {
        internal Reference reference;
        internal XYZ[] corners;
        public Reference Reference { get { return reference; } }
        /// <summary>
        /// Always two triangles over the four box corners, where Revit tessellates the face's real
        /// shape.
        /// </summary>
        public Mesh Triangulate() { return new Mesh(new[] { new MeshTriangle(corners[0], corners[1], corners[2]), new MeshTriangle(corners[0], corners[2], corners[3]) }); }
    }
    public partial class PlanarFace
    {
        public XYZ Normal { get { return FaceNormal; } }
        internal XYZ U { get { return corners[1].Subtract(corners[0]).Normalize(); } }
        internal XYZ V { get { return corners[3].Subtract(corners[0]).Normalize(); } }
        internal UV UVOf(XYZ p) { var r = p.Subtract(corners[0]); return new UV(r.DotProduct(U), r.DotProduct(V)); }
    }
    public abstract partial class Face
    {
        /// <summary>The point at the UV, with the face's axes; BasisZ is the face normal.</summary>
        public Transform ComputeDerivatives(UV uv) { var f = (PlanarFace)this; return new Transform(corners[0].Add(f.U.Multiply(uv.U)).Add(f.V.Multiply(uv.V)), f.U, f.V, f.FaceNormal); }
    }
    public partial class Mesh
    {
        readonly MeshTriangle[] triangles;
        internal Mesh(MeshTriangle[] t) { triangles = t; }
        public int NumTriangles { get { return triangles.Length; } }
        public MeshTriangle Triangle(int i) { return triangles[i]; }
    }
    public partial class MeshTriangle
    {
        readonly XYZ[] v;
        internal MeshTriangle(params XYZ[] v) { this.v = v; }
        public XYZ Vertex(int i) { return v[i]; }
    }
    public partial class FaceArray : IEnumerable<Face>
    {
        readonly IList<Face> faces;
        internal FaceArray(IList<Face> faces) { this.faces = faces; }
        public int Size { get { return faces.Count; } }
        public IEnumerator<Face> GetEnumerator() { return faces.GetEnumerator(); }
        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() { return faces.GetEnumerator(); }
    }

    public partial class Element
    {
        public Level Level { get { return Document.GetElement(LevelId) as Level; } }
        /// <summary>The box solid (Geometry), its faces carrying references to this element and their corners.</summary>
        public GeometryElement get_Geometry(Options options)
        {
            // Each solid face is rebuilt from the element's bounding box, so callers get a box,
            // not the element's real geometry as Revit gives it.
            var g = Geometry(options);
            var b = get_BoundingBox(null);
            foreach (var s in g.OfType<Solid>())
                for (int i = 0; i < s.faces.Count; i++)
                {
                    int a = i / 2, u = (a + 1) % 3, v = (a + 2) % 3;
                    Func<double, double, XYZ> at = (cu, cv) =>
                    {
                        var c = new double[3]; c[a] = i % 2 == 0 ? b.Min[a] : b.Max[a]; c[u] = cu; c[v] = cv;
                        return new XYZ(c[0], c[1], c[2]);
                    };
                    s.faces[i].corners = new[] { at(b.Min[u], b.Min[v]), at(b.Max[u], b.Min[v]), at(b.Max[u], b.Max[v]), at(b.Min[u], b.Max[v]) };
                    s.faces[i].reference = new Reference(this) { faceIndex = i };
                }
            return g;
        }
        /// <summary>
        /// Only face references resolve here, and one with no face index gives null; Revit also
        /// resolves edges and other references.
        /// </summary>
        public GeometryObject GetGeometryObjectFromReference(Reference reference)
        {
            var s = get_Geometry(null).OfType<Solid>().FirstOrDefault();
            return s == null || reference.faceIndex < 0 ? null : s.faces[reference.faceIndex];
        }
    }

    public partial class Instance : Element
    {
        /// <summary>
        /// Any instance but a link gets the identity here, while Revit gives a family instance its
        /// own placement transform.
        /// </summary>
        public Transform GetTransform() { var link = this as RevitLinkInstance; return link != null ? link.GetTotalTransform() : Transform.Identity; }
    }

    public partial class Panel : FamilyInstance { }
    public partial class PanelType : ElementType { }

    public partial class ReferencePlane : Element
    {
        public Reference Reference { get { return new Reference(this); } }
    }

    public partial class FamilyInstance
    {
        /// <summary>A new instance of the symbol at the point; it takes the symbol's instanceParam children as its parameters.</summary>
        internal static FamilyInstance Place(Document doc, XYZ point, FamilySymbol symbol, string hostKey, Element host, XYZ hand)
        {
            var fi = doc.AddElement(symbol.Category != null && symbol.Category.BuiltInCategory == BuiltInCategory.OST_CurtainWallPanels ? new Panel() : new FamilyInstance(), symbol.Name, symbol.Category == null ? (BuiltInCategory?)null : symbol.Category.BuiltInCategory);
            fi.TypeId = symbol.Id;
            fi.location = new LocationPoint { owner = fi, point = point, Rotation = hand == null ? 0 : Math.Atan2(hand.Y, hand.X) };
            if (host != null) { fi.Attributes[hostKey] = host.Id.IntegerValue.ToString(); fi.LevelId = host.LevelId; }
            foreach (var p in symbol.Children.Where(c => c.Name == "instanceParam"))
            {
                var type = (StorageType)Enum.Parse(typeof(StorageType), (string)p.Attribute("type") ?? "String");
                var v = (string)p.Attribute("value");
                fi.AddParameter((string)p.Attribute("name"), BuiltInParameter.INVALID, type,
                    v == null ? null : type == StorageType.Double ? double.Parse(v, System.Globalization.CultureInfo.InvariantCulture) : type == StorageType.Integer ? (object)int.Parse(v) : v, false);
            }
            return fi;
        }
    }
}

namespace Autodesk.Revit.DB.Structure
{
    public enum StructuralType { NonStructural, Beam, Brace, Column, Footing, UnknownFraming }
}

namespace Autodesk.Revit.DB.Architecture
{
    /// <summary>A room tag: attribute room = the tagged room's id, in the view it was placed in (in the linked model of
    /// attribute link when it tags a linked room, ProjectSetup.cs).</summary>
    public partial class RoomTag : Element
    {
        public Room Room
        {
            get
            {
                var link = Document.GetElement(new ElementId(int.Parse(Attr("link") ?? "-1")));
                var d = link == null ? Document : Document.LinkDocument(link);
                return d == null ? null : d.GetElement(new ElementId(int.Parse(Attr("room") ?? "-1"))) as Room;
            }
        }
    }
}

namespace Autodesk.Revit.Creation
{
    using Autodesk.Revit.DB;

    public partial class Application
    {
        public Line NewLineBound(XYZ start, XYZ end) { return Line.CreateBound(start, end); }
    }

    public partial class Document
    {
        /// <summary>Face-based: placed on the referenced face (kept as faceHost; the instance stays when that element goes).</summary>
        public FamilyInstance NewFamilyInstance(Reference face, XYZ location, XYZ referenceDirection, FamilySymbol symbol)
        {
            if (face == null) throw new ArgumentNullException("face");
            return FamilyInstance.Place(doc, location, symbol, "faceHost", doc.GetElement(face.ElementId), referenceDirection);
        }
        /// <summary>Host-based: placed in the host (a window in a wall goes when the wall goes).</summary>
        public FamilyInstance NewFamilyInstance(XYZ location, FamilySymbol symbol, Element host, DB.Structure.StructuralType structuralType)
        {
            // The structural type is ignored in this stub, whereas Revit uses it to decide whether
            // the instance is structural.
            return FamilyInstance.Place(doc, location, symbol, "host", host, null);
        }
        public RoomTag NewRoomTag(Room room, UV point, View view)
        {
            var tag = doc.AddElement(new RoomTag(), "Room Tag", BuiltInCategory.OST_RoomTags);
            tag.location = new LocationPoint { owner = tag, point = new XYZ(point.U, point.V, 0) };
            tag.Attributes["room"] = room.Id.IntegerValue.ToString();
            if (room.Document != doc) tag.Attributes["roomDocument"] = room.Document.PathName;
            if (view != null) tag.OwnerViewId = view.Id;
            return tag;
        }
        public ReferencePlane NewReferencePlane(XYZ bubbleEnd, XYZ freeEnd, XYZ cutVec, View view)
        {
            // cutVec and view are ignored here; Revit uses them to orient the plane and to choose
            // the view it shows in.
            var plane = doc.AddElement(new ReferencePlane(), "Reference Plane", null);
            plane.location = new LocationCurve { owner = plane, curve = Line.CreateBound(bubbleEnd, freeEnd) };
            return plane;
        }
    }
}

namespace Autodesk.Revit.UI.Selection
{
    [Flags]
    public enum ObjectSnapTypes { None = 0, Endpoints = 1, Midpoints = 2, Nearest = 4, WorkPlaneGrid = 8, Intersections = 16, Centers = 32, Perpendicular = 64, Tangents = 128, Quadrants = 256, Points = 512, CodePoints = 1024 }

    public partial class Selection
    {
        /// <summary>
        /// The snap settings are ignored, while Revit limits snapping to those types.
        /// </summary>
        public Autodesk.Revit.DB.XYZ PickPoint(ObjectSnapTypes snapSettings, string prompt) { return PickPoint(prompt); }
    }
}
