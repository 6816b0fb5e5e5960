// Stand-in for the devDept Eyeshot geometry types (points, vectors, plane, quaternion) with the real arithmetic the program uses.
using System;

namespace devDept.Geometry
{
    [Serializable]
    public class Point2D
    {
        public double X, Y;
        public Point2D() { }
        public Point2D(double x, double y) { X = x; Y = y; }
    }

    [Serializable]
    public class Vector2D
    {
        public double X, Y;
        public Vector2D() { }
    }

    [Serializable]
    public class Point3D
    {
        public double X, Y, Z;
        public Point3D() { }
        public Point3D(double x, double y, double z) { X = x; Y = y; Z = z; }
        public static Vector3D operator -(Point3D a, Point3D b) { return new Vector3D(a.X - b.X, a.Y - b.Y, a.Z - b.Z); }
        public static Point3D operator +(Point3D a, Vector3D v) { return new Point3D(a.X + v.X, a.Y + v.Y, a.Z + v.Z); }
    }

    [Serializable]
    public class Vector3D
    {
        public double X, Y, Z;
        public Vector3D() { }
        public Vector3D(double x, double y, double z) { X = x; Y = y; Z = z; }
        public static Vector3D AxisZ { get { return new Vector3D(0, 0, 1); } }
        public double Length { get { return Math.Sqrt(X * X + Y * Y + Z * Z); } }
        public static Vector3D operator *(Vector3D a, double f) { return new Vector3D(a.X * f, a.Y * f, a.Z * f); }
        public static Vector3D Cross(Vector3D a, Vector3D b) { return new Vector3D(a.Y * b.Z - a.Z * b.Y, a.Z * b.X - a.X * b.Z, a.X * b.Y - a.Y * b.X); }
        public void Normalize() { double l = Length; if (l > 0) { X /= l; Y /= l; Z /= l; } }
    }

    /// <summary>Plane through an origin with a unit normal.</summary>
    [Serializable]
    public class Plane
    {
        public Point3D Origin = new Point3D();
        public Vector3D AxisZ = Vector3D.AxisZ;
        public Plane() { }
        /// <summary>
        /// Only the origin and unit normal are set here, while Eyeshot's Plane also derives
        /// in-plane X and Y axes from the three points.
        /// </summary>
        public Plane(Point3D p1, Point3D p2, Point3D p3)
        {
            Origin = new Point3D(p1.X, p1.Y, p1.Z);
            AxisZ = Vector3D.Cross(p2 - p1, p3 - p1);
            AxisZ.Normalize();
        }
    }

    /// <summary>Rotation quaternion (W + Xi + Yj + Zk).</summary>
    [Serializable]
    public class Quaternion
    {
        public double W = 1, X, Y, Z;
        public Quaternion() { }
        public Quaternion(double w, double x, double y, double z) { W = w; X = x; Y = y; Z = z; }
        public Quaternion(Vector3D axis, double angleInDegrees)
        {
            Vector3D a = new Vector3D(axis.X, axis.Y, axis.Z);
            a.Normalize();
            double half = angleInDegrees * Math.PI / 360.0, s = Math.Sin(half);
            W = Math.Cos(half); X = a.X * s; Y = a.Y * s; Z = a.Z * s;
        }
        public static Quaternion operator *(Quaternion a, Quaternion b)
        {
            return new Quaternion(a.W * b.W - a.X * b.X - a.Y * b.Y - a.Z * b.Z,
                                  a.W * b.X + a.X * b.W + a.Y * b.Z - a.Z * b.Y,
                                  a.W * b.Y - a.X * b.Z + a.Y * b.W + a.Z * b.X,
                                  a.W * b.Z + a.X * b.Y - a.Y * b.X + a.Z * b.W);
        }
        public Vector3D Rotate(Vector3D v)
        {
            Quaternion r = this * new Quaternion(0, v.X, v.Y, v.Z) * new Quaternion(W, -X, -Y, -Z);
            return new Vector3D(r.X, r.Y, r.Z);
        }
    }
}
