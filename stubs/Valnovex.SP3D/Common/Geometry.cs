// Stand-in for the CAD system's symbol geometry (Valnovex.SP3D.Common.Middle). No solid modeller:
// each object keeps the points, vectors and sizes it was built from, and a transform moves them.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Collections.ObjectModel;
using Valnovex.SP3D.Common.Middle.Services;

namespace Valnovex.SP3D.Common.Middle
{
    public interface ICurve
    {
        Position Centroid { get; }
    }

    public interface IPoint
    {
        Position Position { get; }
    }
    public interface ISurface { }

    public abstract class Geometry3d : BusinessObject
    {
        private List<KeyValuePair<string, object>> data = new List<KeyValuePair<string, object>>();

        protected Geometry3d() { }
        protected Geometry3d(params object[] namesAndValues)
        {
            for (int i = 0; i + 1 < namesAndValues.Length; i += 2) Keep((string)namesAndValues[i], namesAndValues[i + 1]);
        }

        /// <summary>
        /// Records a defining value: a Position, Vector, number, flag, geometry or a list of these.
        /// Points, vectors and geometry are copied, so later changes to the caller's objects do
        /// not reach this one.
        /// </summary>
        protected void Keep(string name, object value)
        {
            data.RemoveAll(d => d.Key == name);
            data.Add(new KeyValuePair<string, object>(name, Copy(value)));
        }

        private static object Copy(object v)
        {
            if (v is Position) return new Position((Position)v);
            if (v is Vector) return new Vector((Vector)v);
            if (v is Geometry3d)
            {
                var g = (Geometry3d)((Geometry3d)v).MemberwiseClone();
                g.data = g.data.Select(d => new KeyValuePair<string, object>(d.Key, Copy(d.Value))).ToList();
                return g;
            }
            if (v is System.Collections.IEnumerable && !(v is string))
                return ((System.Collections.IEnumerable)v).Cast<object>().Select(Copy).ToList();
            return v;
        }

        /// <summary>A defining value; points and vectors come as copies.</summary>
        protected T Get<T>(string name) { return (T)Copy(data.First(d => d.Key == name).Value); }


        /// <summary>Every position reached through the defining data, nested geometry included.</summary>
        public virtual IEnumerable<Position> Points
        {
            get { return data.SelectMany(d => PointsOf(d.Value)); }
        }

        private static IEnumerable<Position> PointsOf(object v)
        {
            if (v is Position) return new[] { (Position)v };
            if (v is Geometry3d) return ((Geometry3d)v).Points;
            if (v is List<object>) return ((List<object>)v).SelectMany(PointsOf);
            return Enumerable.Empty<Position>();
        }

        public virtual void Transform(Matrix4X4 matrix)
        {
            for (int i = 0; i < data.Count; i++)
                data[i] = new KeyValuePair<string, object>(data[i].Key, TransformValue(data[i].Value, matrix));
        }

        private static object TransformValue(object v, Matrix4X4 matrix)
        {
            if (v is Position) return matrix.Transform((Position)v);
            if (v is Vector) return matrix.Transform((Vector)v);
            if (v is Geometry3d) { ((Geometry3d)v).Transform(matrix); return v; }
            if (v is List<object>) return ((List<object>)v).Select(o => TransformValue(o, matrix)).ToList();
            return v;
        }

        public override string ToString()
        {
            var pts = Points.ToList();
            if (pts.Count == 0) return GetType().Name;
            var low = new Position(pts.Min(p => p.X), pts.Min(p => p.Y), pts.Min(p => p.Z));
            var high = new Position(pts.Max(p => p.X), pts.Max(p => p.Y), pts.Max(p => p.Z));
            return GetType().Name + " " + low + " - " + high;
        }
    }
}

namespace Valnovex.SP3D.Common.Middle
{
    using System.Collections.ObjectModel;

    public enum GeometryIntersectionType { None, Point, Overlap }
    public enum SurfaceSweepOptions { SurfaceSweep_Natural, Mitered, SweepPlanarProfileOnly }
    public enum SweepOptions { StartEndCapped, TranslateAndRotate }

    public abstract class Curve3d : Geometry3d, ICurve
    {
        protected Curve3d(params object[] data) : base(data) { }
        public virtual Position StartPoint { get { return Points.First(); } }
        public virtual Position EndPoint { get { return Points.Last(); } }
        public Position Centroid
        {
            get { var p = Points.ToList(); return new Position(p.Average(q => q.X), p.Average(q => q.Y), p.Average(q => q.Z)); }
        }

        /// <summary>
        /// Crossing point of two straight lines, each bounded by its end points; lines that miss
        /// each other, or have a coordinate that is not a number, give none. No other curves are
        /// intersected here.
        /// </summary>
        public void Intersect(ICurve other, out Collection<Position> points, out Collection<Position> otherPoints, out GeometryIntersectionType type)
        {
            points = new Collection<Position>();
            otherPoints = new Collection<Position>();
            type = GeometryIntersectionType.None;
            var a = this as Line3d;
            var b = other as Line3d;
            if (a == null || b == null) return;
            Vector d1 = a.EndPoint.Subtract(a.StartPoint), d2 = b.EndPoint.Subtract(b.StartPoint), r = a.StartPoint.Subtract(b.StartPoint);
            double aa = d1.Dot(d1), bb = d1.Dot(d2), cc = d2.Dot(d2), dd = d1.Dot(r), ee = d2.Dot(r);
            double den = aa * cc - bb * bb;
            if (!(Math.Abs(den) >= 1e-12)) return;
            double s = (bb * ee - cc * dd) / den, t = (aa * ee - bb * dd) / den;
            if (!(s >= -1e-9 && s <= 1 + 1e-9 && t >= -1e-9 && t <= 1 + 1e-9)) return;
            Position p1 = a.StartPoint.Offset(new Vector(d1.X * s, d1.Y * s, d1.Z * s));
            Position p2 = b.StartPoint.Offset(new Vector(d2.X * t, d2.Y * t, d2.Z * t));
            if (p1.DistanceToPoint(p2) > 1e-6) return;
            points.Add(p1);
            otherPoints.Add(p2);
            type = GeometryIntersectionType.Point;
        }
    }

    public class Point3d : Geometry3d, IPoint
    {
        public Point3d(SP3DConnection connection, double x, double y, double z) : base("Point", new Position(x, y, z)) { }
        public Position Position { get { return Get<Position>("Point"); } }
        public double X { get { return Position.X; } }
        public double Y { get { return Position.Y; } }
        public double Z { get { return Position.Z; } }
    }

    public class Line3d : Curve3d
    {
        public Line3d(Position start, Position end) : base("Start", start, "End", end) { }
        public Line3d(Position start, Vector direction, double length)
            : this(start, start.Offset(Scaled(direction, length))) { }
        internal static Vector Scaled(Vector v, double length) { var c = new Vector(v); c.Length = length; return c; }
        public override Position StartPoint { get { return Get<Position>("Start"); } }
        public override Position EndPoint { get { return Get<Position>("End"); } }
    }

    public class LineString3d : Curve3d
    {
        public LineString3d(IEnumerable<Position> points) : base("Points", points) { }
    }

    /// <summary>Arc from start to end about a centre, turning positively about the normal.</summary>
    public class Arc3d : Curve3d
    {
        public Arc3d(Position center, Vector normal, Position start, Position end) : base("Center", center, "Normal", normal, "Start", start, "End", end) { }
        public Arc3d(SP3DConnection connection, Position center, Vector normal, Position start, Position end) : this(center, normal, start, end) { }
        public Arc3d(Arc3d other) : this(new Position(other.Center), new Vector(other.Normal), new Position(other.StartPoint), new Position(other.EndPoint)) { }

        /// <summary>Arc through three points.</summary>
        public Arc3d(Position start, Position middle, Position end)
            : base("Center", Circumcenter(start, middle, end), "Normal", middle.Subtract(start).Cross(end.Subtract(middle)), "Start", start, "End", end) { }

        private static Position Circumcenter(Position a, Position b, Position c)
        {
            Vector ab = b.Subtract(a), ac = c.Subtract(a), n = ab.Cross(ac);
            double d = 2 * n.Dot(n);
            if (d == 0) throw new ArgumentException("The three points of an arc lie on a line.");
            Vector t1 = n.Cross(ab), t2 = ac.Cross(n);
            double k1 = ac.Dot(ac) / d, k2 = ab.Dot(ab) / d;
            return a.Offset(new Vector(t1.X * k1 + t2.X * k2, t1.Y * k1 + t2.Y * k2, t1.Z * k1 + t2.Z * k2));
        }

        public Position Center { get { return Get<Position>("Center"); } }
        public Vector Normal { get { return Get<Vector>("Normal"); } }
        public override Position StartPoint { get { return Get<Position>("Start"); } }
        public override Position EndPoint { get { return Get<Position>("End"); } }

        /// <summary>Setting the radius keeps centre and angles and moves both end points.</summary>
        public double Radius
        {
            get { return StartPoint.DistanceToPoint(Center); }
            set
            {
                Keep("Start", Center.Offset(Line3d.Scaled(StartPoint.Subtract(Center), value)));
                Keep("End", Center.Offset(Line3d.Scaled(EndPoint.Subtract(Center), value)));
            }
        }
    }

    public class Circle3d : Curve3d
    {
        public Circle3d(Position center, Vector normal, double radius) : base("Center", center, "Normal", normal, "Radius", radius) { }

        /// <summary>The centre and the circle's points on two perpendicular diameters.</summary>
        public override IEnumerable<Position> Points
        {
            get
            {
                Vector n = Get<Vector>("Normal"), u = n.GetOrthogonalVector(), v = n.Cross(u);
                u.Length = v.Length = Get<double>("Radius");
                return AxisEnds(Get<Position>("Center"), u, v);
            }
        }

        internal static IEnumerable<Position> AxisEnds(Position c, Vector u, Vector v)
        {
            return new[] { c, c.Offset(u), c.Offset(v), c.Offset(new Vector(-u.X, -u.Y, -u.Z)), c.Offset(new Vector(-v.X, -v.Y, -v.Z)) };
        }
    }

    public class EllipticalArc3d : Curve3d
    {
        public EllipticalArc3d(Position center, Vector normal, Vector majorAxis, double minorMajorRatio, double startAngle, double sweepAngle)
            : base("Center", center, "Normal", normal, "MajorAxis", majorAxis, "Ratio", minorMajorRatio, "StartAngle", startAngle, "SweepAngle", sweepAngle) { }

        /// <summary>Point at angle a from the major axis, turning about the normal.</summary>
        private Position At(double a)
        {
            Vector major = Get<Vector>("MajorAxis"), n = new Vector(Get<Vector>("Normal"));
            n.Length = 1;
            Vector minor = n.Cross(major);
            double r = Get<double>("Ratio");
            return Get<Position>("Center").Offset(new Vector(Math.Cos(a) * major.X + Math.Sin(a) * r * minor.X,
                                                             Math.Cos(a) * major.Y + Math.Sin(a) * r * minor.Y,
                                                             Math.Cos(a) * major.Z + Math.Sin(a) * r * minor.Z));
        }

        public override Position StartPoint { get { return At(Get<double>("StartAngle")); } }
        public override Position EndPoint { get { return At(Get<double>("StartAngle") + Get<double>("SweepAngle")); } }
    }

    public class BSplineCurve3d : Curve3d
    {
        public BSplineCurve3d(int order, IEnumerable<Position> poles, Vector startTangent, Vector endTangent, bool periodic, bool closed)
            : base("Order", order, "Poles", poles, "StartTangent", startTangent, "EndTangent", endTangent, "Closed", closed) { }
    }

    public class ComplexString3d : Curve3d
    {
        public ComplexString3d(IEnumerable<ICurve> curves) : base("Curves", curves) { }
        public ComplexString3d(ICurve curve, double tolerance) : base("Curves", new[] { curve }) { }
    }

    public abstract class Surface3d : Geometry3d, ISurface
    {
        protected Surface3d(params object[] data) : base(data) { }

        /// <summary>No surface modeller stands behind this stand-in: surfaces are not intersected.</summary>
        public void Intersect(ISurface other, out Collection<ICurve> curves, out GeometryIntersectionType type)
        {
            curves = new Collection<ICurve>();
            type = GeometryIntersectionType.None;
        }

        /// <summary>No surface modeller stands behind this stand-in: no crossing points are found.</summary>
        public void Intersect(ICurve curve, out Collection<BusinessObject> points, out GeometryIntersectionType type)
        {
            points = null;
            type = GeometryIntersectionType.None;
        }

        /// <summary>The profile swept along the path, kept as one surface.</summary>
        public static Collection<Surface3d> GetSweepSurfacesFromCurve(ICurve path, ICurve profile, SurfaceSweepOptions options)
        {
            return new Collection<Surface3d> { new SweepSurface3d(path, profile, options) };
        }

        public static Collection<Surface3d> GetSweepSurfacesFromCurve(ICurve path, ICurve profile, SurfaceSweepOptions options,
            Position normalPoint, Vector profileNormal, Position profileAnchor, Vector profileXAxis)
        {
            return GetSweepSurfacesFromCurve(path, profile, options);
        }
    }

    public class SweepSurface3d : Surface3d
    {
        public SweepSurface3d(ICurve path, ICurve profile, SurfaceSweepOptions options) : base("Path", path, "Profile", profile, "Options", options) { }
    }

    public class Projection3d : Surface3d
    {
        public Projection3d(ICurve curve, Vector direction, double length, bool capped) : base("Curve", curve, "Direction", direction, "Length", length, "Capped", capped) { }

        /// <summary>The curve's points and the same points at the far end of the projection.</summary>
        public override IEnumerable<Position> Points
        {
            get
            {
                var curve = Get<Geometry3d>("Curve").Points.ToList();
                var d = new Vector(Get<Vector>("Direction"));
                if (d.Length == 0) return curve;
                d.Length = Get<double>("Length");
                return curve.Concat(curve.Select(p => p.Offset(d)));
            }
        }
    }

    public class Revolution3d : Surface3d
    {
        public Revolution3d(ICurve curve, Vector axis, Position center, double angle, bool capped)
            : base("Curve", curve, "Axis", axis, "Center", center, "Angle", angle, "Capped", capped) { }
    }

    public class Ruled3d : Surface3d
    {
        public Ruled3d(ICurve curve1, ICurve curve2, bool capped) : base("Curve1", curve1, "Curve2", curve2, "Capped", capped) { }
        public Ruled3d(SP3DConnection connection, ICurve curve1, ICurve curve2, bool capped) : this(curve1, curve2, capped) { }
    }

    public class BSplineSurface3d : Surface3d
    {
        public BSplineSurface3d(SP3DConnection connection, Surface3d surface) : base("Surface", surface) { }
        public BSplineSurface3d(SP3DConnection connection, int uOrder, IEnumerable<int> knots, IEnumerable<Position> poles, int vOrder, int rows, int uClosed, int vClosed)
            : base("UOrder", uOrder, "Poles", poles) { }

        public void AddBoundary(ComplexString3d boundary) { Keep("Boundary", boundary); }
    }
}

namespace Valnovex.SP3D.Common.Middle
{
    public class Cone3d : Surface3d
    {
        public Cone3d(Position baseCenter, Position topCenter, double baseRadius, double topRadius)
            : base("BaseCenter", baseCenter, "TopCenter", topCenter, "BaseRadius", baseRadius, "TopRadius", topRadius) { }
    }

    public class Plane3d : Surface3d
    {
        public Plane3d(IEnumerable<ComplexString3d> boundaries) : base("Boundaries", boundaries) { }

        /// <summary>Normal of the plane, from the first three points of its outer boundary.</summary>
        public Vector Normal
        {
            get
            {
                var p = Points.Take(3).ToList();
                var n = p[1].Subtract(p[0]).Cross(p[2].Subtract(p[1]));
                n.Length = 1;
                return n;
            }
        }

        public void GetBoundaries(out Collection<ComplexString3d> boundaries)
        {
            boundaries = new Collection<ComplexString3d>(Get<List<object>>("Boundaries").Cast<ComplexString3d>().ToList());
        }
    }

    public class Ellipse3d : Curve3d
    {
        public Ellipse3d(Position center, Vector normal, Vector majorAxis, double minorMajorRatio)
            : base("Center", center, "Normal", normal, "MajorAxis", majorAxis, "Ratio", minorMajorRatio) { }

        /// <summary>The centre and the ends of both axes.</summary>
        public override IEnumerable<Position> Points
        {
            get
            {
                Vector major = Get<Vector>("MajorAxis"), minor = Get<Vector>("Normal").Cross(major);
                minor.Length = major.Length * Get<double>("Ratio");
                return Circle3d.AxisEnds(Get<Position>("Center"), major, minor);
            }
        }
    }
}

namespace Valnovex.SP3D.Common.Middle.Services
{
    /// <summary>
    /// Builds simple shapes at ActivePosition. SetOrientation gives the primary direction (along
    /// which boxes and cylinders stand and arcs start) and the secondary direction (towards which
    /// arcs sweep); the third direction is primary x secondary. Fresh, they are X and Y.
    /// SetActiveMatrix places later shapes with a whole transform instead.
    /// </summary>
    public class SymbolGeometryHelper
    {
        private Vector primary = new Vector(1, 0, 0);
        private Vector secondary = new Vector(0, 1, 0);
        private Matrix4X4 active;

        public Position ActivePosition { get; set; }
        public SymbolGeometryHelper() { ActivePosition = new Position(0, 0, 0); }

        public void SetOrientation(Vector primaryDirection, Vector secondaryDirection)
        {
            primary = new Vector(primaryDirection); primary.Length = 1;
            secondary = new Vector(secondaryDirection); secondary.Length = 1;
        }

        public void SetActiveMatrix(Matrix4X4 matrix) { active = new Matrix4X4(matrix); }

        private Vector Third { get { var t = primary.Cross(secondary); t.Length = 1; return t; } }
        private Vector Along(double p, double s, double t)
        {
            Vector n = Third;
            return new Vector(primary.X * p + secondary.X * s + n.X * t,
                              primary.Y * p + secondary.Y * s + n.Y * t,
                              primary.Z * p + secondary.Z * s + n.Z * t);
        }
        private Position At(double p, double s, double t) { return ActivePosition.Offset(Along(p, s, t)); }
        private T Placed<T>(T g) where T : Geometry3d { if (active != null) g.Transform(active); return g; }

        /// <summary>
        /// Box standing on ActivePosition: length along the primary direction, width along the
        /// secondary and height along the third, both centred on it.
        /// </summary>
        public Projection3d CreateBox(SP3DConnection connection, double length, double width, double height)
        {
            return CreateBox(connection, length, width, height, 5);
        }

        /// <summary>
        /// Box standing on ActivePosition along the primary direction, its cross section (width
        /// along the secondary, height along the third direction) touching ActivePosition at a
        /// cardinal point: 9 is the corner from which the section runs up both directions, 5 the
        /// centre, 1 the opposite corner; the rest lie between, by width then by height.
        /// </summary>
        public Projection3d CreateBox(SP3DConnection connection, double length, double width, double height, int cardinalPoint)
        {
            double s0 = ((cardinalPoint - 1) % 3 - 2) * width / 2, t0 = ((cardinalPoint - 1) / 3 - 2) * height / 2;
            var outline = new LineString3d(new[] { At(0, s0, t0), At(0, s0 + width, t0), At(0, s0 + width, t0 + height), At(0, s0, t0 + height), At(0, s0, t0) });
            return Placed(new Projection3d(outline, new Vector(primary), length, true));
        }

        public Projection3d CreateCylinder(SP3DConnection connection, double radius, double height)
        {
            return Placed(new Projection3d(new Circle3d(new Position(ActivePosition), new Vector(primary), radius), new Vector(primary), height, true));
        }

        public Cone3d CreateCone(SP3DConnection connection, double baseRadius, double topRadius, double height)
        {
            return Placed(new Cone3d(new Position(ActivePosition), At(height, 0, 0), baseRadius, topRadius));
        }

        /// <summary>
        /// Arc about ActivePosition in the plane of the two directions: it starts on the primary
        /// direction and sweeps towards the secondary one (away from it for a negative angle).
        /// </summary>
        public Arc3d CreateArc(SP3DConnection connection, double radius, double sweepAngle)
        {
            Vector normal = sweepAngle < 0 ? Along(0, 0, -1) : Third;
            return Placed(new Arc3d(new Position(ActivePosition), normal, At(radius, 0, 0),
                                    At(radius * Math.Cos(sweepAngle), radius * Math.Sin(sweepAngle), 0)));
        }

        /// <summary>Ellipse about ActivePosition in the plane of the two directions, its major radius along the secondary one.</summary>
        public Curve3d CreateEllipse(SP3DConnection connection, double majorRadius, double minorRadius, double sweepAngle)
        {
            return Placed(new Ellipse3d(new Position(ActivePosition), Third, Along(0, majorRadius, 0), minorRadius / majorRadius));
        }

        public Curve3d CreateLineString(SP3DConnection connection, IEnumerable<Position> points, bool closed)
        {
            var list = points.ToList();
            if (closed && list.Count > 0) list.Add(new Position(list[0]));
            return Placed(new LineString3d(list));
        }

        public Plane3d CreatePlaneWithHoles(SP3DConnection connection, IEnumerable<ComplexString3d> boundaries)
        {
            return Placed(new Plane3d(boundaries));
        }
    }
}
