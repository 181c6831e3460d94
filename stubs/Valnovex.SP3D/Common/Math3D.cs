// Stand-in for the CAD system's 3-D math types (Valnovex.SP3D.Common.Middle): positions, vectors and
// 4x4 transforms with real math, for running the project's code outside the CAD system.
using System;

namespace Valnovex.SP3D.Common.Middle
{
    public class Position
    {
        public double X { get; set; }
        public double Y { get; set; }
        public double Z { get; set; }

        public Position() { }
        public Position(double x, double y, double z) { X = x; Y = y; Z = z; }
        public Position(Position other) : this(other.X, other.Y, other.Z) { }

        public Position Offset(Vector v) { return new Position(X + v.X, Y + v.Y, Z + v.Z); }
        public Vector Subtract(Position p) { return new Vector(X - p.X, Y - p.Y, Z - p.Z); }
        public double DistanceToPoint(Position p) { return Subtract(p).Length; }
        public override string ToString()
        {
            return string.Format(System.Globalization.CultureInfo.InvariantCulture, "({0:0.######}, {1:0.######}, {2:0.######})", X, Y, Z);
        }
    }

    public class Vector
    {
        public double X { get; set; }
        public double Y { get; set; }
        public double Z { get; set; }

        public Vector() { }
        public Vector(double x, double y, double z) { X = x; Y = y; Z = z; }
        public Vector(Vector other) : this(other.X, other.Y, other.Z) { }

        public void Set(double x, double y, double z) { X = x; Y = y; Z = z; }

        /// <summary>Setting the length rescales the vector along its direction.</summary>
        public double Length
        {
            get { return Math.Sqrt(X * X + Y * Y + Z * Z); }
            set
            {
                double l = Length;
                if (l == 0) throw new InvalidOperationException("Zero vector has no direction.");
                X *= value / l; Y *= value / l; Z *= value / l;
            }
        }

        public double Dot(Vector v) { return X * v.X + Y * v.Y + Z * v.Z; }
        public Vector Cross(Vector v) { return new Vector(Y * v.Z - Z * v.Y, Z * v.X - X * v.Z, X * v.Y - Y * v.X); }
        /// <summary>A unit vector perpendicular to this one.</summary>
        public Vector GetOrthogonalVector()
        {
            Vector other = Math.Abs(X) < 0.9 * Length ? new Vector(1, 0, 0) : new Vector(0, 1, 0);
            Vector r = Cross(other);
            r.Length = 1;
            return r;
        }


        /// <summary>
        /// Angle from this vector to v, 0 to 2π, counted positively about refNormal.
        /// </summary>
        public double Angle(Vector v, Vector refNormal)
        {
            double a = Math.Atan2(Cross(v).Length, Dot(v));
            if (refNormal != null && Cross(v).Dot(refNormal) < 0) a = 2 * Math.PI - a;
            return a;
        }

        public override string ToString()
        {
            return string.Format(System.Globalization.CultureInfo.InvariantCulture, "[{0:0.######}, {1:0.######}, {2:0.######}]", X, Y, Z);
        }
    }

    /// <summary>
    /// Column-major 4x4 transform: indices 0-2 hold the image of X, 4-6 of Y, 8-10 of Z and 12-14
    /// the translation. Translate and Rotate apply their step after the current transform.
    /// </summary>
    public class Matrix4X4
    {
        private double[] m = new double[16];

        public Matrix4X4() { SetIdentity(); }
        public Matrix4X4(Matrix4X4 other) { Array.Copy(other.m, m, 16); }

        public void SetIdentity()
        {
            Array.Clear(m, 0, 16);
            m[0] = m[5] = m[10] = m[15] = 1;
        }

        public double GetIndexValue(int index) { return m[index]; }

        public Position Origin
        {
            get { return new Position(m[12], m[13], m[14]); }
            set { m[12] = value.X; m[13] = value.Y; m[14] = value.Z; }
        }

        /// <summary>this = other * this: other is applied after the current transform.</summary>
        public void MultiplyMatrix(Matrix4X4 other) { m = Multiply(other.m, m); }

        private static double[] Multiply(double[] a, double[] b)
        {
            var r = new double[16];
            for (int col = 0; col < 4; col++)
                for (int row = 0; row < 4; row++)
                {
                    double s = 0;
                    for (int k = 0; k < 4; k++) s += a[k * 4 + row] * b[col * 4 + k];
                    r[col * 4 + row] = s;
                }
            return r;
        }

        public void Translate(Vector v)
        {
            var t = new Matrix4X4();
            t.m[12] = v.X; t.m[13] = v.Y; t.m[14] = v.Z;
            MultiplyMatrix(t);
        }

        /// <summary>Rotation by angle (radians, right-handed) about an axis through the origin.</summary>
        public void Rotate(double angle, Vector axis)
        {
            double l = axis.Length;
            double x = axis.X / l, y = axis.Y / l, z = axis.Z / l;
            double c = Math.Cos(angle), s = Math.Sin(angle), t = 1 - c;
            var r = new Matrix4X4();
            r.m[0] = t * x * x + c; r.m[1] = t * x * y + s * z; r.m[2] = t * x * z - s * y;
            r.m[4] = t * x * y - s * z; r.m[5] = t * y * y + c; r.m[6] = t * y * z + s * x;
            r.m[8] = t * x * z + s * y; r.m[9] = t * y * z - s * x; r.m[10] = t * z * z + c;
            MultiplyMatrix(r);
        }

        /// <summary>Rotation about an axis through center.</summary>
        public void Rotate(double angle, Vector axis, Position center)
        {
            Translate(new Vector(-center.X, -center.Y, -center.Z));
            Rotate(angle, axis);
            Translate(new Vector(center.X, center.Y, center.Z));
        }

        public Position Transform(Position p)
        {
            return new Position(m[0] * p.X + m[4] * p.Y + m[8] * p.Z + m[12],
                                m[1] * p.X + m[5] * p.Y + m[9] * p.Z + m[13],
                                m[2] * p.X + m[6] * p.Y + m[10] * p.Z + m[14]);
        }

        public Vector Transform(Vector v)
        {
            return new Vector(m[0] * v.X + m[4] * v.Y + m[8] * v.Z,
                              m[1] * v.X + m[5] * v.Y + m[9] * v.Z,
                              m[2] * v.X + m[6] * v.Y + m[10] * v.Z);
        }
    }
}
