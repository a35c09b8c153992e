// Stand-in for Revit's Autodesk.Revit.DB geometry (RevitAPI.dll): points, bounding boxes, lines and element
// locations, only as deep as the add-ins' jobs need.
using System;

namespace Autodesk.Revit.DB
{
    public partial class XYZ
    {
        public XYZ() { }
        public XYZ(double x, double y, double z) { X = x; Y = y; Z = z; }
        public double X { get; }
        public double Y { get; }
        public double Z { get; }
        public static XYZ Zero { get { return new XYZ(0, 0, 0); } }
        public static XYZ BasisX { get { return new XYZ(1, 0, 0); } }
        public static XYZ BasisY { get { return new XYZ(0, 1, 0); } }
        public static XYZ BasisZ { get { return new XYZ(0, 0, 1); } }
        public XYZ Add(XYZ o) { return new XYZ(X + o.X, Y + o.Y, Z + o.Z); }
        public XYZ Subtract(XYZ o) { return new XYZ(X - o.X, Y - o.Y, Z - o.Z); }
        public XYZ Multiply(double f) { return new XYZ(X * f, Y * f, Z * f); }
        public XYZ Divide(double f) { return new XYZ(X / f, Y / f, Z / f); }
        public XYZ Negate() { return new XYZ(-X, -Y, -Z); }
        public double DotProduct(XYZ o) { return X * o.X + Y * o.Y + Z * o.Z; }
        public XYZ CrossProduct(XYZ o) { return new XYZ(Y * o.Z - Z * o.Y, Z * o.X - X * o.Z, X * o.Y - Y * o.X); }
        public double GetLength() { return Math.Sqrt(DotProduct(this)); }
        public XYZ Normalize() { var l = GetLength(); return l == 0 ? this : Divide(l); }
        public double DistanceTo(XYZ o) { return Subtract(o).GetLength(); }
        public bool IsAlmostEqualTo(XYZ o) { return DistanceTo(o) < 1e-9; }
        public bool IsAlmostEqualTo(XYZ o, double tolerance) { return DistanceTo(o) < tolerance; }
        public static XYZ operator +(XYZ a, XYZ b) { return a.Add(b); }
        public static XYZ operator -(XYZ a, XYZ b) { return a.Subtract(b); }
        public static XYZ operator *(XYZ a, double f) { return a.Multiply(f); }
        public static XYZ operator *(double f, XYZ a) { return a.Multiply(f); }
        public static XYZ operator /(XYZ a, double f) { return a.Divide(f); }
        public double this[int i] { get { return i == 0 ? X : i == 1 ? Y : Z; } }
        public override string ToString() { return "(" + X + ", " + Y + ", " + Z + ")"; }
    }

    public partial class BoundingBoxXYZ
    {
        public BoundingBoxXYZ() { }
        public XYZ Min { get; set; } = XYZ.Zero;
        public XYZ Max { get; set; } = XYZ.Zero;
        public bool Enabled { get; set; } = true;
    }

    public abstract partial class GeometryObject { }

    public abstract partial class Curve : GeometryObject
    {
        public abstract XYZ GetEndPoint(int index);
        public double Length { get { return GetEndPoint(0).DistanceTo(GetEndPoint(1)); } }
    }

    public partial class Line : Curve
    {
        readonly XYZ p0, p1;
        Line(XYZ p0, XYZ p1) { this.p0 = p0; this.p1 = p1; }
        public static Line CreateBound(XYZ p0, XYZ p1)
        {
            if (p0.DistanceTo(p1) < 1e-6) throw new ArgumentException("Curve length is too small.");
            return new Line(p0, p1);
        }
        public override XYZ GetEndPoint(int index) { return index == 0 ? p0 : p1; }
        public XYZ Direction { get { return p1.Subtract(p0).Normalize(); } }
        public XYZ Origin { get { return p0; } }
    }

    public abstract partial class Location { }

    public partial class LocationPoint : Location
    {
        internal Element owner;
        internal XYZ point;
        public XYZ Point
        {
            get { return point; }
            set { owner.Document.CheckModifiable(); point = value; }
        }
        public double Rotation { get; internal set; }
        public bool Move(XYZ translation) { Point = point.Add(translation); return true; }
    }

    public partial class LocationCurve : Location
    {
        internal Element owner;
        internal Curve curve;
        public Curve Curve
        {
            get { return curve; }
            set { owner.Document.CheckModifiable(); curve = value; }
        }
        public bool Move(XYZ translation)
        {
            Curve = Line.CreateBound(curve.GetEndPoint(0).Add(translation), curve.GetEndPoint(1).Add(translation));
            return true;
        }
    }

    public partial class Element
    {
        internal Location location;
        public Location Location { get { return location; } }
        internal BoundingBoxXYZ box;
        /// <summary>The model file's box, or the one spanned by the location when the file gives none.</summary>
        public BoundingBoxXYZ get_BoundingBox(View view)
        {
            var lp = location as LocationPoint;
            var lc = location as LocationCurve;
            XYZ shift = XYZ.Zero;
            if (box != null && lp != null && boxAt != null) shift = lp.Point.Subtract(boxAt);
            if (box != null) return new BoundingBoxXYZ { Min = box.Min.Add(shift), Max = box.Max.Add(shift) };
            if (lp != null) return new BoundingBoxXYZ { Min = lp.Point, Max = lp.Point };
            if (lc != null)
            {
                XYZ a = lc.Curve.GetEndPoint(0), b = lc.Curve.GetEndPoint(1);
                return new BoundingBoxXYZ
                {
                    Min = new XYZ(Math.Min(a.X, b.X), Math.Min(a.Y, b.Y), Math.Min(a.Z, b.Z)),
                    Max = new XYZ(Math.Max(a.X, b.X), Math.Max(a.Y, b.Y), Math.Max(a.Z, b.Z))
                };
            }
            return null;
        }
        /// <summary>Where the point location stood when the box was given, so the box moves with the element.</summary>
        internal XYZ boxAt;
    }
}
