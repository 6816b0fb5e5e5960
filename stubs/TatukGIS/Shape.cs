// Stand-in for the TatukGIS GIS library, written from the program's calls: shapes (parts of points, attributes, WKT, geometry operations via NetTopologySuite).
using System;
using System.Collections.Generic;
using System.Linq;
using NetTopologySuite.Geometries;
using NetTopologySuite.IO;

namespace TatukGIS.NDK
{
    public class TGIS_Shape
    {
        internal readonly List<List<TGIS_Point3D>> Parts = new List<List<TGIS_Point3D>>();
        internal Dictionary<string, object> Values = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
        TGIS_ParamsSectionVector paramsSection;

        public TGIS_ShapeType ShapeType { get; internal set; }
        public TGIS_DimensionType Dimension { get; internal set; }
        public TGIS_LayerVector Layer { get; internal set; }
        public int Uid { get; internal set; } = -1;
        public bool IsDeleted { get; internal set; }
        public bool IsSelected { get; set; }
        internal TGIS_ParamsSectionVector OwnParams => paramsSection;
        public TGIS_ParamsSectionVector Params => paramsSection ?? (paramsSection = Layer != null ? Layer.Params.CreateCopy() : new TGIS_ParamsSectionVector());

        internal TGIS_Shape(TGIS_ShapeType type, TGIS_DimensionType dim) { ShapeType = type; Dimension = dim; }

        internal static TGIS_Shape Make(TGIS_ShapeType type, TGIS_DimensionType dim)
        {
            switch (type)
            {
                case TGIS_ShapeType.Point: return new TGIS_ShapePoint(dim);
                case TGIS_ShapeType.MultiPoint: return new TGIS_ShapeMultiPoint(dim);
                case TGIS_ShapeType.Arc: return new TGIS_ShapeArc(dim);
                case TGIS_ShapeType.Polygon: return new TGIS_ShapePolygon(dim);
                case TGIS_ShapeType.MultiPatch: return new TGIS_ShapeMultiPatch(dim);
                default: return new TGIS_Shape(type, dim);
            }
        }

        internal bool HasZ => Dimension == TGIS_DimensionType.XYZ || Dimension == TGIS_DimensionType.XYZM;

        // ---- building ----
        public void Lock(TGIS_Lock mode) { }
        public void Unlock() => Changed();
        TGIS_Extent? extCache;
        internal void Changed() { extCache = null; Layer?.Touch(this); }
        public void Reset() { Parts.Clear(); Changed(); }
        public void AddPart() { Parts.Add(new List<TGIS_Point3D>()); extCache = null; }
        List<TGIS_Point3D> LastPart { get { if (Parts.Count == 0) AddPart(); return Parts[Parts.Count - 1]; } }
        public void AddPoint(TGIS_Point p) { LastPart.Add(new TGIS_Point3D(p.X, p.Y, 0, 0)); Changed(); }
        public void AddPoint3D(TGIS_Point3D p) { LastPart.Add(new TGIS_Point3D(p.X, p.Y, p.Z, p.M)); Changed(); }

        public void AddPointBearing(double angle, double distance, bool absolute)
        {
            var part = LastPart;
            if (part.Count == 0) return;
            var last = part[part.Count - 1];
            double dir;
            if (absolute || part.Count < 2) dir = Math.PI / 2 - angle;
            else { var prev = part[part.Count - 2]; dir = Math.Atan2(last.Y - prev.Y, last.X - prev.X) + angle; }
            AddPoint(new TGIS_Point(last.X + distance * Math.Cos(dir), last.Y + distance * Math.Sin(dir)));
        }

        public void StrokeArc(TGIS_Point3D center, double radiusX, double radiusY, double start, double stop, double rotation, int points)
        {
            if (points < 2) points = 2;
            for (int i = 0; i < points; i++)
            {
                double a = start + (stop - start) * i / (points - 1);
                double x = radiusX * Math.Cos(a), y = radiusY * Math.Sin(a);
                AddPoint(new TGIS_Point(center.X + x * Math.Cos(rotation) - y * Math.Sin(rotation), center.Y + x * Math.Sin(rotation) + y * Math.Cos(rotation)));
            }
        }

        // ---- reading ----
        public int GetNumParts => Parts.Count;
        // A polygon part reads as a closed ring, its first point again at its end (as in a shapefile), also when built without it.
        List<TGIS_Point3D> Ring(int part) { var p = Parts[part]; return ShapeType == TGIS_ShapeType.Polygon && p.Count > 1 && !Same(p[0], p[p.Count - 1]) ? p.Concat(new[] { p[0] }).ToList() : p; }
        public int GetPartSize(int part) => part >= 0 && part < Parts.Count ? Ring(part).Count : 0;
        public int GetNumPoints => Enumerable.Range(0, Parts.Count).Sum(i => Ring(i).Count);
        public TGIS_Point GetPoint(int part, int index) { var p = Ring(part)[index]; return new TGIS_Point(p.X, p.Y); }
        public TGIS_Point3D GetPoint3D(int part, int index) { var p = Ring(part)[index]; return new TGIS_Point3D(p.X, p.Y, p.Z, p.M); }
        IEnumerable<TGIS_Point3D> All => Enumerable.Range(0, Parts.Count).SelectMany(Ring);
        public TGIS_Point GetFirstPoint() { var p = All.FirstOrDefault(); return new TGIS_Point(p.X, p.Y); }
        public TGIS_Point GetLastPoint() { var p = All.LastOrDefault(); return new TGIS_Point(p.X, p.Y); }
        public TGIS_Point3D GetFirstPoint3D => All.Select(p => new TGIS_Point3D(p.X, p.Y, p.Z, p.M)).FirstOrDefault();
        public TGIS_Point3D GetLastPoint3D => All.Select(p => new TGIS_Point3D(p.X, p.Y, p.Z, p.M)).LastOrDefault();

        public TGIS_Extent Extent
        {
            get { if (extCache == null) { var e = TGIS_Extent.NoWorld(); foreach (var p in All) e.Add(p.X, p.Y); extCache = e; } return extCache.Value; }
        }

        public double Length()
        {
            double sum = 0;
            foreach (var part in Parts)
            {
                for (int i = 1; i < part.Count; i++) sum += Math.Sqrt(Math.Pow(part[i].X - part[i - 1].X, 2) + Math.Pow(part[i].Y - part[i - 1].Y, 2));
                if (ShapeType == TGIS_ShapeType.Polygon && part.Count > 2 && !Same(part[0], part[part.Count - 1]))
                    sum += Math.Sqrt(Math.Pow(part[0].X - part[part.Count - 1].X, 2) + Math.Pow(part[0].Y - part[part.Count - 1].Y, 2));
            }
            return sum;
        }
        public double Area() => ShapeType == TGIS_ShapeType.Polygon || ShapeType == TGIS_ShapeType.MultiPatch ? (ToGeometry()?.Area ?? 0) : 0;
        public TGIS_Point Centroid()
        {
            var g = ToGeometry();
            if (g == null || g.IsEmpty) return GetFirstPoint();
            var c = g.Centroid;
            return new TGIS_Point(c.X, c.Y);
        }
        public double Distance(TGIS_Point p) => Distance(p, 0);
        public double Distance(TGIS_Point p, double precision)
        {
            var g = ToGeometry();
            return g == null ? double.MaxValue : g.Distance(Geo.Factory.CreatePoint(new Coordinate(p.X, p.Y)));
        }
        public double Distance2Part(TGIS_Point p, double precision, int part, ref TGIS_Point snap)
        {
            if (part < 0 || part >= Parts.Count || Parts[part].Count == 0) return double.MaxValue;
            var pts = Parts[part].Select(q => new Coordinate(q.X, q.Y)).ToList();
            if (ShapeType == TGIS_ShapeType.Polygon && pts.Count > 2) pts.Add(pts[0]);
            Geometry g = pts.Count == 1 ? (Geometry)Geo.Factory.CreatePoint(pts[0]) : Geo.Factory.CreateLineString(pts.ToArray());
            var nearest = NetTopologySuite.Operation.Distance.DistanceOp.NearestPoints(g, Geo.Factory.CreatePoint(new Coordinate(p.X, p.Y)));
            snap = new TGIS_Point(nearest[0].X, nearest[0].Y);
            return nearest[0].Distance(new Coordinate(p.X, p.Y));
        }
        public bool IsInsidePolygon(TGIS_Shape polygon)
        {
            var a = ToGeometry(); var b = polygon?.ToGeometry();
            return a != null && b != null && b.Covers(a);
        }

        // ---- attributes ----
        public object GetField(string name) => Layer != null ? Layer.ReadField(this, name) : (Values.TryGetValue(name, out var v) ? v : null);
        public void SetField(string name, object value)
        {
            if (Layer != null) Layer.WriteField(this, name, value);
            else Values[name] = value;
        }
        public void CopyFields(TGIS_Shape source)
        {
            if (source == null) return;
            if (source.Layer == null) { foreach (var kv in source.Values) SetField(kv.Key, kv.Value); return; }
            foreach (var f in source.Layer.FieldsList)
                if (!f.Deleted && (Layer == null || Layer.FindField(f.NewName) >= 0)) SetField(f.NewName, source.GetField(f.NewName));
        }

        // ---- editing and copies ----
        public TGIS_Shape MakeEditable() { Layer?.Touch(this); return this; }
        public void Delete() { IsDeleted = true; IsSelected = false; Layer?.Touch(this); }
        /// <summary>
        /// Does nothing in this stub; in TatukGIS, Flash briefly highlights the shape on the viewer
        /// that shows its layer.
        /// </summary>
        public void Flash() { }

        internal TGIS_Shape CloneAs(TGIS_ShapeType type)
        {
            var s = Make(type, Dimension);
            foreach (var part in Parts) s.Parts.Add(part.Select(p => new TGIS_Point3D(p.X, p.Y, p.Z, p.M)).ToList());
            s.Layer = Layer;
            s.Values = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
            if (Layer != null) foreach (var f in Layer.FieldsList) { if (!f.Deleted) s.Values[f.NewName] = GetField(f.NewName); }
            else foreach (var kv in Values) s.Values[kv.Key] = kv.Value;
            s.detached = true;
            return s;
        }
        internal bool detached;
        public TGIS_Shape CreateCopy() => CloneAs(ShapeType);
        /// <summary>
        /// The coordinate system argument is ignored here, so the copy keeps the source coordinates
        /// unchanged; TatukGIS instead returns the copy with its coordinates converted into the
        /// given system.
        /// </summary>
        public TGIS_Shape CreateCopyCS(TGIS_CSCoordinateSystem cs) => CreateCopy();
        public void CopyGeometry(TGIS_Shape source)
        {
            Parts.Clear();
            foreach (var part in source.Parts) Parts.Add(part.Select(p => new TGIS_Point3D(p.X, p.Y, p.Z, p.M)).ToList());
            Changed();
        }
        public void AppendGeometry(TGIS_Shape source)
        {
            foreach (var part in source.Parts) Parts.Add(part.Select(p => new TGIS_Point3D(p.X, p.Y, p.Z, p.M)).ToList());
            Changed();
        }
        // Adds this (copied) shape to its layer as a new shape with the same fields.
        public TGIS_Shape AddToLayer() => Layer == null ? this : Layer.AddShape(this, true);
        public void SetPosition(TGIS_Point p, object reserved, double precision)
        {
            var c = ShapeType == TGIS_ShapeType.Point ? GetFirstPoint() : Centroid();
            if (!All.Any()) return;
            double dx = p.X - c.X, dy = p.Y - c.Y;
            foreach (var part in Parts) for (int i = 0; i < part.Count; i++) { var q = part[i]; q.X += dx; q.Y += dy; part[i] = q; }
            Changed();
        }

        public TGIS_ShapePolygon AsPolygon => ShapeType == TGIS_ShapeType.Polygon && this is TGIS_ShapePolygon sp ? sp : (TGIS_ShapePolygon)CloneAs(TGIS_ShapeType.Polygon);
        public TGIS_ShapeArc AsArc() => this is TGIS_ShapeArc sa ? sa : (TGIS_ShapeArc)CloneAs(TGIS_ShapeType.Arc);
        public TGIS_ShapePoint AsPoint
        {
            get
            {
                if (this is TGIS_ShapePoint sp) return sp;
                var c = ShapeType == TGIS_ShapeType.Polygon ? Centroid() : GetFirstPoint();
                var s = (TGIS_ShapePoint)CloneAs(TGIS_ShapeType.Point);
                s.Parts.Clear();
                if (All.Any()) { s.AddPart(); s.LastPart.Add(new TGIS_Point3D(c.X, c.Y, 0, 0)); }
                return s;
            }
        }
        public TGIS_ShapeMultiPoint AsMultiPoint => this is TGIS_ShapeMultiPoint sm ? sm : (TGIS_ShapeMultiPoint)CloneAs(TGIS_ShapeType.MultiPoint);

        // ---- WKT ----
        public void ImportFromWKT(string wkt)
        {
            Parts.Clear();
            if (!string.IsNullOrWhiteSpace(wkt)) FromGeometry(new WKTReader().Read(wkt));
            Changed();
        }
        public string ExportToWKT()
        {
            var g = ToGeometry();
            if (g == null) return "";
            return new WKTWriter(HasZ ? 3 : 2).Write(g);
        }
        public string ExportToEWKT => ExportToWKT();

        // ---- topology helpers ----
        public TGIS_Shape Simplify(double tolerance) => Simplify(tolerance, false);
        public TGIS_Shape Simplify(double tolerance, bool keepTopology)
        {
            var g = ToGeometry();
            if (g == null) return this;
            var r = NetTopologySuite.Simplify.DouglasPeuckerSimplifier.Simplify(g, tolerance);
            return FromResult(r, ShapeType);
        }
        public TGIS_Shape Combine(TGIS_Shape other, TGIS_TopologyCombineType type)
        {
            var a = ToGeometry(); var b = other?.ToGeometry();
            if (a == null) return other; if (b == null) return this;
            Geometry r = type == TGIS_TopologyCombineType.TGIS_CombineIntersection ? a.Intersection(b)
                : type == TGIS_TopologyCombineType.TGIS_CombineDifference ? a.Difference(b) : a.Union(b);
            Parts.Clear(); FromGeometry(r); Changed(); return this; // in place, as the program keeps the shape it calls Combine on
        }
        public TGIS_Shape GetIntersect(TGIS_Extent extent)
        {
            var g = ToGeometry();
            if (g == null) return null;
            var r = g.Intersection(Geo.Factory.ToGeometry(extent.ToEnvelope()));
            return r.IsEmpty ? null : FromResult(r, ShapeType);
        }

        internal TGIS_Shape FromResult(Geometry g, TGIS_ShapeType preferred)
        {
            var type = TypeOf(g, preferred);
            var s = Make(type, Dimension);
            s.Layer = Layer; s.detached = true;
            if (Layer != null) foreach (var f in Layer.FieldsList) { if (!f.Deleted) s.Values[f.NewName] = GetField(f.NewName); }
            else foreach (var kv in Values) s.Values[kv.Key] = kv.Value;
            s.FromGeometry(g);
            return s;
        }
        internal static TGIS_ShapeType TypeOf(Geometry g, TGIS_ShapeType preferred)
        {
            if (g is Polygon || g is MultiPolygon) return TGIS_ShapeType.Polygon;
            if (g is LineString || g is MultiLineString) return TGIS_ShapeType.Arc;
            if (g is Point) return TGIS_ShapeType.Point;
            if (g is MultiPoint) return TGIS_ShapeType.MultiPoint;
            return preferred;
        }

        static bool Same(TGIS_Point3D a, TGIS_Point3D b) => a.X == b.X && a.Y == b.Y;

        Coordinate Coord(TGIS_Point3D p)
        {
            if (Dimension == TGIS_DimensionType.XYZM) return new CoordinateZM(p.X, p.Y, p.Z, p.M);
            if (Dimension == TGIS_DimensionType.XYZ) return new CoordinateZ(p.X, p.Y, p.Z);
            if (Dimension == TGIS_DimensionType.XYM) return new CoordinateM(p.X, p.Y, p.M);
            return new Coordinate(p.X, p.Y);
        }

        // The shape as a NetTopologySuite geometry (null when it has no points).
        internal Geometry ToGeometry()
        {
            var parts = Parts.Where(p => p.Count > 0).ToList();
            if (parts.Count == 0) return null;
            var f = Geo.Factory;
            switch (ShapeType)
            {
                case TGIS_ShapeType.Point:
                    return f.CreatePoint(Coord(parts[0][0]));
                case TGIS_ShapeType.MultiPoint:
                    return f.CreateMultiPoint(parts.SelectMany(p => p).Select(p => f.CreatePoint(Coord(p))).ToArray());
                case TGIS_ShapeType.Arc:
                    {
                        var lines = parts.Select(p => { var c = p.Select(Coord).ToList(); if (c.Count == 1) c.Add(c[0].Copy()); return f.CreateLineString(c.ToArray()); }).ToArray();
                        return lines.Length == 1 ? (Geometry)lines[0] : f.CreateMultiLineString(lines);
                    }
                case TGIS_ShapeType.Polygon:
                case TGIS_ShapeType.MultiPatch:
                    {
                        var rings = new List<LinearRing>();
                        foreach (var p in parts)
                        {
                            var c = p.Select(Coord).ToList();
                            if (!c[0].Equals2D(c[c.Count - 1])) c.Add(c[0].Copy());
                            while (c.Count < 4) c.Add(c[0].Copy());
                            rings.Add(f.CreateLinearRing(c.ToArray()));
                        }
                        // Larger rings first; a ring inside an earlier shell becomes its hole.
                        var ordered = rings.OrderByDescending(r => Math.Abs(NetTopologySuite.Algorithm.Area.OfRing(r.CoordinateSequence))).ToList();
                        var shells = new List<(LinearRing shell, Polygon test, List<LinearRing> holes)>();
                        foreach (var r in ordered)
                        {
                            var owner = shells.FirstOrDefault(s => s.test.Contains(f.CreatePoint(r.Coordinates[0])));
                            if (owner.shell != null) owner.holes.Add(r);
                            else shells.Add((r, f.CreatePolygon(r), new List<LinearRing>()));
                        }
                        var polys = shells.Select(s => f.CreatePolygon(s.shell, s.holes.ToArray())).ToArray();
                        return polys.Length == 1 ? (Geometry)polys[0] : f.CreateMultiPolygon(polys);
                    }
                default:
                    return f.CreateMultiPoint(parts.SelectMany(p => p).Select(p => f.CreatePoint(Coord(p))).ToArray());
            }
        }

        internal void FromGeometry(Geometry g)
        {
            extCache = null;
            if (g == null || g.IsEmpty) return;
            if (ShapeType == TGIS_ShapeType.Unknown || ShapeType == TGIS_ShapeType.Null) ShapeType = TypeOf(g, ShapeType);
            for (int i = 0; i < g.NumGeometries; i++)
            {
                var gi = g.GetGeometryN(i);
                if (gi is Polygon poly)
                {
                    AddRing(poly.ExteriorRing.Coordinates);
                    foreach (var h in poly.InteriorRings) AddRing(h.Coordinates);
                }
                else if (gi is GeometryCollection) FromGeometry(gi);
                else if (ShapeType == TGIS_ShapeType.MultiPoint && gi is Point)
                {
                    if (Parts.Count == 0) AddPart();
                    Parts[0].Add(P3(gi.Coordinate));
                }
                else AddRing(gi.Coordinates);
            }
        }
        void AddRing(Coordinate[] cs)
        {
            AddPart();
            foreach (var c in cs) LastPart.Add(P3(c));
        }
        static TGIS_Point3D P3(Coordinate c) => new TGIS_Point3D(c.X, c.Y, double.IsNaN(c.Z) ? 0 : c.Z, double.IsNaN(c.M) ? 0 : c.M);
    }

    public class TGIS_ShapePoint : TGIS_Shape { internal TGIS_ShapePoint(TGIS_DimensionType d) : base(TGIS_ShapeType.Point, d) { } }
    public class TGIS_ShapeMultiPoint : TGIS_Shape { internal TGIS_ShapeMultiPoint(TGIS_DimensionType d) : base(TGIS_ShapeType.MultiPoint, d) { } }
    public class TGIS_ShapePolygon : TGIS_Shape { internal TGIS_ShapePolygon(TGIS_DimensionType d) : base(TGIS_ShapeType.Polygon, d) { } }
    public class TGIS_ShapeMultiPatch : TGIS_Shape { internal TGIS_ShapeMultiPatch(TGIS_DimensionType d) : base(TGIS_ShapeType.MultiPatch, d) { } }
    public class TGIS_ShapeArc : TGIS_Shape
    {
        internal TGIS_ShapeArc(TGIS_DimensionType d) : base(TGIS_ShapeType.Arc, d) { }
        // Points where this line crosses another shape; Nothing when they do not meet.
        public TGIS_PointList GetCrossings(TGIS_Shape other)
        {
            var a = ToGeometry(); var b = other?.ToGeometry();
            if (a == null || b == null) return null;
            var r = a.Intersection(b);
            if (r.IsEmpty) return null;
            var list = new TGIS_PointList();
            foreach (var c in r.Coordinates) list.Add(new TGIS_Point(c.X, c.Y));
            return list;
        }
    }
}
