// Stand-in for Revit's geometry members (RevitAPI.dll): transforms, geometry options, and element geometry, which
// here is the solid box of the element's bounding box (six planar faces, twelve straight edges).
using System;
using System.Collections.Generic;
using System.Linq;

namespace Autodesk.Revit.DB
{
    public partial class Transform
    {
        public Transform(XYZ origin, XYZ basisX, XYZ basisY, XYZ basisZ) { Origin = origin; BasisX = basisX; BasisY = basisY; BasisZ = basisZ; }
        public XYZ Origin { get; set; }
        public XYZ BasisX { get; set; }
        public XYZ BasisY { get; set; }
        public XYZ BasisZ { get; set; }
        public static Transform Identity { get { return new Transform(XYZ.Zero, XYZ.BasisX, XYZ.BasisY, XYZ.BasisZ); } }
        public bool IsIdentity
        {
            get { return Origin.IsAlmostEqualTo(XYZ.Zero) && BasisX.IsAlmostEqualTo(XYZ.BasisX) && BasisY.IsAlmostEqualTo(XYZ.BasisY) && BasisZ.IsAlmostEqualTo(XYZ.BasisZ); }
        }
        public XYZ OfVector(XYZ v) { return BasisX.Multiply(v.X).Add(BasisY.Multiply(v.Y)).Add(BasisZ.Multiply(v.Z)); }
        public XYZ OfPoint(XYZ p) { return Origin.Add(OfVector(p)); }
        /// <summary>This transform applied after the other one.</summary>
        public Transform Multiply(Transform right)
        {
            return new Transform(OfPoint(right.Origin), OfVector(right.BasisX), OfVector(right.BasisY), OfVector(right.BasisZ));
        }
        /// <summary>The transform that undoes this one (the stand-in's transforms are turns and moves, so the basis is transposed).</summary>
        public Transform Inverse
        {
            get
            {
                var t = new Transform(XYZ.Zero, new XYZ(BasisX.X, BasisY.X, BasisZ.X), new XYZ(BasisX.Y, BasisY.Y, BasisZ.Y), new XYZ(BasisX.Z, BasisY.Z, BasisZ.Z));
                t.Origin = t.OfVector(Origin).Negate();
                return t;
            }
        }
        public static Transform CreateTranslation(XYZ v) { var t = Identity; t.Origin = v; return t; }
        /// <summary>Rotation by the angle about an axis through the point (the axis is taken as Z, as the add-ins use it).</summary>
        public static Transform CreateRotationAtPoint(XYZ axis, double angle, XYZ point)
        {
            // Any axis other than Z throws an ArgumentException in this stub; Revit's
            // CreateRotationAtPoint rotates about any axis.
            if (!axis.Normalize().IsAlmostEqualTo(XYZ.BasisZ)) throw new ArgumentException("Only rotations about Z are supported by the stand-in.");
            double c = Math.Cos(angle), s = Math.Sin(angle);
            var r = new Transform(XYZ.Zero, new XYZ(c, s, 0), new XYZ(-s, c, 0), XYZ.BasisZ);
            r.Origin = point.Subtract(r.OfVector(point));
            return r;
        }
    }

    public partial class BoundingBoxXYZ
    {
        Transform transform;
        public Transform Transform { get { return transform ?? Transform.Identity; } set { transform = value; } }
    }

    public partial class Options
    {
        public bool ComputeReferences { get; set; }
        public ViewDetailLevel DetailLevel { get; set; }
        public bool IncludeNonVisibleObjects { get; set; }
    }

    public partial class GeometryElement : GeometryObject, IEnumerable<GeometryObject>
    {
        internal readonly List<GeometryObject> items = new List<GeometryObject>();
        public IEnumerator<GeometryObject> GetEnumerator() { return items.GetEnumerator(); }
        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() { return items.GetEnumerator(); }
    }
    public partial class GeometryInstance : GeometryObject
    {
        internal GeometryElement geometry;
        public GeometryElement GetInstanceGeometry() { return geometry; }
    }

    public partial class Edge : GeometryObject
    {
        readonly Curve curve;
        internal Edge(Curve c) { curve = c; }
        public Curve AsCurve() { return curve; }
    }
    public abstract partial class Face : GeometryObject { }
    public partial class PlanarFace : Face
    {
        internal PlanarFace(XYZ normal, XYZ origin) { FaceNormal = normal; Origin = origin; }
        public XYZ FaceNormal { get; }
        public XYZ Origin { get; }
    }
    public partial class Solid : GeometryObject
    {
        internal readonly List<Face> faces = new List<Face>();
        internal readonly List<Edge> edges = new List<Edge>();
        public FaceArray Faces { get { return new FaceArray(faces); } }
        public IEnumerable<Edge> Edges { get { return edges; } }
        /// <summary>The solid box between two corners.</summary>
        internal static Solid Box(XYZ a, XYZ b)
        {
            var s = new Solid();
            for (int axis = 0; axis < 3; axis++)
                foreach (var sign in new[] { -1, 1 })
                {
                    var n = new XYZ(axis == 0 ? sign : 0, axis == 1 ? sign : 0, axis == 2 ? sign : 0);
                    s.faces.Add(new PlanarFace(n, sign < 0 ? a : b));
                }
            Func<int, XYZ> corner = i => new XYZ((i & 1) == 0 ? a.X : b.X, (i & 2) == 0 ? a.Y : b.Y, (i & 4) == 0 ? a.Z : b.Z);
            for (int i = 0; i < 8; i++)
                for (int bit = 1; bit < 8; bit <<= 1)
                    if ((i & bit) == 0 && corner(i).DistanceTo(corner(i | bit)) > 1e-6) s.edges.Add(new Edge(Line.CreateBound(corner(i), corner(i | bit))));
            return s;
        }
    }

    // Curve kinds the add-ins tell apart; each is known here by its two end points.
    public partial class Arc : Curve { internal XYZ p0, p1; public override XYZ GetEndPoint(int i) { return i == 0 ? p0 : p1; } }
    public partial class Ellipse : Curve { internal XYZ p0, p1; public override XYZ GetEndPoint(int i) { return i == 0 ? p0 : p1; } }
    public partial class NurbSpline : Curve { internal XYZ p0, p1; public override XYZ GetEndPoint(int i) { return i == 0 ? p0 : p1; } }
    public partial class HermiteSpline : Curve { internal XYZ p0, p1; public override XYZ GetEndPoint(int i) { return i == 0 ? p0 : p1; } }

    public partial class Element
    {
        /// <summary>The element's geometry: the solid of its bounding box (none when it has no box or the box is flat).</summary>
        public GeometryElement Geometry(Options options)
        {
            // The options argument is ignored, so detail level, view and references change nothing
            // here, whereas Revit uses them to choose the geometry it returns.
            var g = new GeometryElement();
            var b = get_BoundingBox(null);
            if (b != null && !b.Min.IsAlmostEqualTo(b.Max)) g.items.Add(Solid.Box(b.Min, b.Max));
            return g;
        }
    }
}

namespace Autodesk.Revit.Creation
{
    public partial class Application
    {
        public Autodesk.Revit.DB.Options NewGeometryOptions() { return new Autodesk.Revit.DB.Options(); }
    }
}

namespace Autodesk.Revit.ApplicationServices
{
    public partial class Application
    {
        public Autodesk.Revit.Creation.Application Create { get { return new Autodesk.Revit.Creation.Application(); } }
    }
}
