// Stand-in for the devDept Eyeshot entities: each holds its geometry and what the program sets on it; meshes build their real triangles.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Runtime.Serialization;
using devDept.Geometry;

namespace devDept.Eyeshot
{
    /// <summary>Triangle given by three vertex indices.</summary>
    [Serializable]
    public class IndexTriangle
    {
        /// <summary>
        /// Entities keep their geometry in public fields. GetPoints feeds extents, and GetFaces
        /// feeds triangle export, where only Triangle, Quad and Mesh yield faces, so points, lines,
        /// paths, joints and bars add nothing to an exported surface. Store and Restore, which the
        /// serialization constructor uses, walk the class chain up from the runtime type. They keep
        /// every instance field that is neither NonSerialized nor a delegate, under a key made of
        /// the declaring class name and the field name.
        /// </summary>
        public int V1, V2, V3;
        public IndexTriangle() { }
        public IndexTriangle(int v1, int v2, int v3) { V1 = v1; V2 = v2; V3 = v3; }
    }

    /// <summary>Index triangle with texture coordinate indices.</summary>
    [Serializable]
    public class RichTriangle : IndexTriangle
    {
        public int T1, T2, T3;
        public RichTriangle() { }
        public RichTriangle(int v1, int v2, int v3) : base(v1, v2, v3) { }
    }
}

namespace devDept.Eyeshot.Entities
{
    public enum colorMethodType { byLayer, byEntity, byParent }
    public enum meshNatureType { Plain, Smooth, RichPlain, RichSmooth, MulticolorPlain, MulticolorSmooth }
    public enum meshEdgeStyleType { None, Boundary, Sharp, Hidden, HiddenThin, Smooth, IsoParametric, BackVisible, DrawFaceContours }
    public enum meshNormalAveragingType { None, Averaged }

    /// <summary>Base of all entities. SaveFile/OpenFile store every field of an entity, of derived classes too.</summary>
    [Serializable]
    public abstract class Entity
    {
        public Color Color = Color.Black;
        public colorMethodType ColorMethod;
        public colorMethodType LineTypeMethod;
        public object EntityData;
        public bool Selected;
        public bool Selectable = true;
        public bool Visible = true;
        public int LayerIndex;

        protected Entity() { }

        protected Entity(SerializationInfo info, StreamingContext context) { Restore(this, info); }

        internal static void Store(object entity, SerializationInfo info)
        {
            foreach (var f in Fields(entity.GetType())) info.AddValue(f.DeclaringType.Name + "." + f.Name, f.GetValue(entity), f.FieldType);
        }

        internal static void Restore(object entity, SerializationInfo info)
        {
            foreach (var f in Fields(entity.GetType())) f.SetValue(entity, info.GetValue(f.DeclaringType.Name + "." + f.Name, f.FieldType));
        }

        static IEnumerable<System.Reflection.FieldInfo> Fields(Type t)
        {
            const System.Reflection.BindingFlags all = System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.Public |
                System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.DeclaredOnly;
            for (; t != typeof(object); t = t.BaseType)
                foreach (var f in t.GetFields(all)) if (!f.IsNotSerialized && !typeof(Delegate).IsAssignableFrom(f.FieldType)) yield return f;
        }

        /// <summary>Corner points of the entity (for extents).</summary>
        internal abstract IEnumerable<Point3D> GetPoints();

        /// <summary>Triangles of the entity's surface (for STL/OBJ export).</summary>
        internal virtual IEnumerable<Point3D[]> GetFaces() { yield break; }
    }

    [Serializable]
    public class Point : Entity
    {
        public Point3D Position;
        public Point(Point3D position) { Position = position; }
        internal override IEnumerable<Point3D> GetPoints() { if (Position != null) yield return Position; }
    }

    [Serializable]
    public class Line : Entity
    {
        public Point3D StartPoint, EndPoint;
        public Line(Point3D start, Point3D end) { StartPoint = start; EndPoint = end; }
        internal override IEnumerable<Point3D> GetPoints() { return new[] { StartPoint, EndPoint }.Where(p => p != null); }
    }

    [Serializable]
    public class Triangle : Entity
    {
        public Point3D[] Vertices;
        public int VisibleEdgeFlag = 7;
        public Triangle(Point3D p1, Point3D p2, Point3D p3) { Vertices = new[] { p1, p2, p3 }; }
        public Triangle(double x1, double y1, double z1, double x2, double y2, double z2, double x3, double y3, double z3)
            : this(new Point3D(x1, y1, z1), new Point3D(x2, y2, z2), new Point3D(x3, y3, z3)) { }
        internal override IEnumerable<Point3D> GetPoints() { return Vertices.Where(p => p != null); }
        internal override IEnumerable<Point3D[]> GetFaces() { if (Vertices.All(p => p != null)) yield return Vertices; }
    }

    [Serializable]
    public class Quad : Entity
    {
        public Point3D[] Vertices;
        public Quad(Point3D p1, Point3D p2, Point3D p3, Point3D p4) { Vertices = new[] { p1, p2, p3, p4 }; }
        public Quad(double x1, double y1, double z1, double x2, double y2, double z2,
                    double x3, double y3, double z3, double x4, double y4, double z4)
            : this(new Point3D(x1, y1, z1), new Point3D(x2, y2, z2), new Point3D(x3, y3, z3), new Point3D(x4, y4, z4)) { }
        internal override IEnumerable<Point3D> GetPoints() { return Vertices.Where(p => p != null); }
        internal override IEnumerable<Point3D[]> GetFaces()
        {
            if (Vertices.Any(p => p == null)) yield break;
            yield return new[] { Vertices[0], Vertices[1], Vertices[2] };
            yield return new[] { Vertices[0], Vertices[2], Vertices[3] };
        }
    }

    /// <summary>Sphere of the given radius around a point.</summary>
    [Serializable]
    public class Joint : Entity
    {
        public Point3D Center;
        public double Radius;
        public int Slices;
        public Joint(double x, double y, double z, double radius, int slices) { Center = new Point3D(x, y, z); Radius = radius; Slices = slices; }
        internal override IEnumerable<Point3D> GetPoints() { yield return Center; }
    }

    /// <summary>Cylinder of the given radius between two points.</summary>
    [Serializable]
    public class Bar : Entity
    {
        public Point3D StartPoint, EndPoint;
        public double Radius;
        public int Slices;
        public Bar(double x1, double y1, double z1, double x2, double y2, double z2, double radius, int slices)
        { StartPoint = new Point3D(x1, y1, z1); EndPoint = new Point3D(x2, y2, z2); Radius = radius; Slices = slices; }
        internal override IEnumerable<Point3D> GetPoints() { return new[] { StartPoint, EndPoint }.Where(p => p != null); }
    }

    [Serializable]
    public class LinearPath : Entity
    {
        public Point3D[] Vertices;
        public LinearPath(int count) { Vertices = new Point3D[count]; }
        public LinearPath(Point3D[] vertices) { Vertices = vertices; }
        internal override IEnumerable<Point3D> GetPoints() { return Vertices.Where(p => p != null); }

        /// <summary>Side walls swept along (dx, dy, dz), two triangles per segment.</summary>
        public Mesh Extrude(double dx, double dy, double dz, double tolerance, meshNatureType nature)
        {
            var d = new Vector3D(dx, dy, dz);
            var pts = Vertices.Where(p => p != null).ToArray();
            var m = new Mesh(pts.Length * 2, nature);
            var tris = new List<IndexTriangle>();
            for (int i = 0; i < pts.Length; i++)
            {
                m.Vertices[2 * i] = pts[i];
                m.Vertices[2 * i + 1] = pts[i] + d;
                if (i > 0) { tris.Add(new IndexTriangle(2 * i - 2, 2 * i, 2 * i + 1)); tris.Add(new IndexTriangle(2 * i - 2, 2 * i + 1, 2 * i - 1)); }
            }
            m.Triangles = tris.ToArray();
            return m;
        }
    }

    /// <summary>Triangle mesh: vertices and index triangles.</summary>
    [Serializable]
    public class Mesh : Entity
    {
        public Point3D[] Vertices = new Point3D[0];
        public IndexTriangle[] Triangles = new IndexTriangle[0];
        public Point2D[] TextureCoords;
        public meshNatureType NatureType;
        public meshEdgeStyleType EdgeStyle;
        public meshNormalAveragingType NormalAveragingMode;
        public string MaterialName;

        public Mesh() { }
        public Mesh(int vertexCount) { Vertices = new Point3D[vertexCount]; }
        public Mesh(int vertexCount, meshNatureType nature) : this(vertexCount) { NatureType = nature; }
        public Mesh(int vertexCount, int triangleCount, meshNatureType nature) : this(vertexCount, nature) { Triangles = new IndexTriangle[triangleCount]; }
        public Mesh(Point3D[] vertices, IndexTriangle[] triangles) { Vertices = vertices; Triangles = triangles; }
        protected Mesh(SerializationInfo info, StreamingContext context) : base(info, context) { }

        /// <summary>Takes the vertices three by three as triangles; an unfilled (Nothing) corner ends the list.</summary>
        public void FromTriangles(Point3D[] vertices)
        {
            int n = 0;
            while (n + 2 < vertices.Length && vertices[n] != null && vertices[n + 1] != null && vertices[n + 2] != null) n += 3;
            Vertices = vertices.Take(n).ToArray();
            Triangles = Enumerable.Range(0, n / 3).Select(i => new IndexTriangle(3 * i, 3 * i + 1, 3 * i + 2)).ToArray();
        }

        public void Translate(double dx, double dy, double dz)
        {
            var d = new Vector3D(dx, dy, dz);
            for (int i = 0; i < Vertices.Length; i++) if (Vertices[i] != null) Vertices[i] = Vertices[i] + d;
        }

        /// <summary>Edges of the mesh; the stand-in draws none.</summary>
        protected virtual void DrawEdges() { }

        /// <summary>Flat mesh of a closed outline, triangulated by ear clipping in its XY projection.</summary>
        public static Mesh CreatePlanar(IList<Point3D> outline, meshNatureType nature)
        {
            var pts = outline.Where(p => p != null).ToList();
            if (pts.Count > 1 && pts[0].X == pts[pts.Count - 1].X && pts[0].Y == pts[pts.Count - 1].Y) pts.RemoveAt(pts.Count - 1);
            var m = new Mesh(pts.ToArray(), new IndexTriangle[0]) { NatureType = nature };
            double area = 0;
            for (int i = 0; i < pts.Count; i++) { var a = pts[i]; var b = pts[(i + 1) % pts.Count]; area += a.X * b.Y - b.X * a.Y; }
            var idx = Enumerable.Range(0, pts.Count).ToList();
            if (area < 0) idx.Reverse();
            var tris = new List<IndexTriangle>();
            int guard = idx.Count * idx.Count;
            for (int i = 0; idx.Count > 3 && guard-- > 0; i = (i + 1) % idx.Count)
            {
                int a = idx[(i + idx.Count - 1) % idx.Count], b = idx[i], c = idx[(i + 1) % idx.Count];
                if (Cross(pts[a], pts[b], pts[c]) <= 0) continue;
                bool ear = true;
                foreach (int k in idx)
                    if (k != a && k != b && k != c && Cross(pts[a], pts[b], pts[k]) >= 0 && Cross(pts[b], pts[c], pts[k]) >= 0 && Cross(pts[c], pts[a], pts[k]) >= 0) { ear = false; break; }
                if (!ear) continue;
                tris.Add(new IndexTriangle(a, b, c));
                idx.RemoveAt(i);
                i = Math.Max(i - 2, -1);
            }
            if (idx.Count == 3) tris.Add(new IndexTriangle(idx[0], idx[1], idx[2]));
            m.Triangles = tris.ToArray();
            return m;
        }

        static double Cross(Point3D a, Point3D b, Point3D c) { return (b.X - a.X) * (c.Y - a.Y) - (b.Y - a.Y) * (c.X - a.X); }

        /// <summary>UV sphere around the origin.</summary>
        public static Mesh CreateSphere(double radius, int slices, int stacks)
        {
            var v = new List<Point3D>();
            var t = new List<IndexTriangle>();
            for (int i = 0; i <= stacks; i++)
            {
                double phi = Math.PI * i / stacks;
                for (int j = 0; j < slices; j++)
                {
                    double th = 2 * Math.PI * j / slices;
                    v.Add(new Point3D(radius * Math.Sin(phi) * Math.Cos(th), radius * Math.Sin(phi) * Math.Sin(th), radius * Math.Cos(phi)));
                    if (i > 0)
                    {
                        int a = (i - 1) * slices + j, b = (i - 1) * slices + (j + 1) % slices;
                        t.Add(new IndexTriangle(a, a + slices, b + slices));
                        t.Add(new IndexTriangle(a, b + slices, b));
                    }
                }
            }
            return new Mesh(v.ToArray(), t.ToArray());
        }

        internal override IEnumerable<Point3D> GetPoints() { return Vertices.Where(p => p != null); }

        internal override IEnumerable<Point3D[]> GetFaces()
        {
            foreach (var t in Triangles)
                if (t != null && t.V1 < Vertices.Length && t.V2 < Vertices.Length && t.V3 < Vertices.Length
                    && Vertices[t.V1] != null && Vertices[t.V2] != null && Vertices[t.V3] != null)
                    yield return new[] { Vertices[t.V1], Vertices[t.V2], Vertices[t.V3] };
        }
    }
}
