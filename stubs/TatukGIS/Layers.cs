// Stand-in for the TatukGIS GIS library, written from the program's calls: layers (vector in memory, shapefiles via NetTopologySuite, ASCII grids, images; web layers hold their path and span the world).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Linq;
using NetTopologySuite.Geometries;
using NetTopologySuite.IO.Esri;
using NetTopologySuite.IO.Esri.Dbf;
using NetTopologySuite.IO.Esri.Dbf.Fields;
using NetTopologySuite.IO.Esri.Shapefiles.Readers;
using NetTopologySuite.IO.Esri.Shapefiles.Writers;

namespace TatukGIS.NDK
{
    public class TGIS_LayerAbstract
    {
        protected TGIS_Extent extent = TGIS_Extent.NoWorld();
        public string Name { get; set; } = "";
        // A layer with no caption of its own gives its name.
        string caption; public string Caption { get => string.IsNullOrEmpty(caption) ? Name : caption; set => caption = value; }
        public string Path { get; set; } = "";
        public bool Active { get; set; } = true;
        public bool Collapsed { get; set; }
        public bool HideFromLegend { get; set; }
        public int Transparency { get; set; } = 100;
        public int ZOrder { get; set; }
        public TGIS_LayerAbstract ParentLayer { get; set; }
        public TGIS_CSCoordinateSystem CS { get; set; } = new TGIS_CSUnknownCoordinateSystem();
        public bool MustSave { get; protected set; }
        public string FileInfo => GetType().Name.Substring(9) + " " + Path;
        public TGIS_ParamsList ParamsList { get; } = new TGIS_ParamsList();
        public virtual TGIS_Extent Extent { get => extent.Copy(); set => extent = value; }
        /// <summary>
        /// This stub returns the layer's own extent unchanged. TatukGIS gives this extent in the
        /// viewer's coordinate system.
        /// </summary>
        public TGIS_Extent ProjectedExtent => Extent;
        public virtual void RecalcExtent() { }
        public virtual void Open() { }
        public virtual TGIS_Shape GetShape(int uid) => null;
        public virtual void DeselectAll() { }
        public virtual void SaveData() { }
        public void SaveAll() => SaveData();
        public virtual void RevertAll() { }
        // The layer's data are read whole at Open, so there is no handle to release.
        public void Dispose() { }
        internal TatukGIS.NDK.WinForms.TGIS_ViewerWnd Viewer;
        // Set for a layer that GisCreateLayer makes, until its file is read; the viewer reads it when it is added unread.
        internal bool Unread;
        internal string FullPath => string.IsNullOrEmpty(Path) ? Path : Path.Replace('\\', System.IO.Path.DirectorySeparatorChar);
    }

    // Iteration over the shapes that FindFirst/Loop select (usable in For Each).
    public class TGIS_LayerVectorEnumerator : IEnumerator<TGIS_Shape>, IEnumerable<TGIS_Shape>
    {
        readonly List<TGIS_Shape> items; int index = -1;
        internal TGIS_LayerVectorEnumerator(List<TGIS_Shape> list) { items = list; }
        public TGIS_Shape Current => index >= 0 && index < items.Count ? items[index] : null;
        object IEnumerator.Current => Current;
        public TGIS_Shape GetCurrent() => Current;
        public bool MoveNext() { while (++index < items.Count) if (!items[index].IsDeleted) return true; return false; }
        public void Reset() => index = -1;
        public void Dispose() { }
        public TGIS_LayerVectorEnumerator GetEnumerator() => this;
        IEnumerator<TGIS_Shape> IEnumerable<TGIS_Shape>.GetEnumerator() => this;
        IEnumerator IEnumerable.GetEnumerator() => this;
    }

    // Vector layer held in memory: shapes, attribute fields, queries.
    public partial class TGIS_LayerVector : TGIS_LayerAbstract
    {
        internal readonly List<TGIS_Shape> Shapes = new List<TGIS_Shape>();
        readonly Dictionary<int, TGIS_Shape> byUid = new Dictionary<int, TGIS_Shape>();
        internal readonly TGIS_FieldInfoList FieldsList = new TGIS_FieldInfoList();
        int lastUid;
        bool extentValid = true;
        List<TGIS_Shape> found; int foundPos;

        public TGIS_ShapeType DefaultShapeType { get; set; } = TGIS_ShapeType.Unknown;
        public TGIS_DimensionType DefaultDimension { get; set; } = TGIS_DimensionType.XY;
        public bool IgnoreShapeParams { get; set; }
        /// <summary>
        /// In this stub the flag is only stored, and every query still scans all shapes in turn. In
        /// TatukGIS, setting it makes spatial queries use an R-tree index.
        /// </summary>
        public bool UseRTree { get; set; }
        // SQL filter on the whole layer: drawing, FindFirst and Loop take only the shapes it holds true for ("" takes all).
        // A query that cannot be read is refused (ArgumentException) and the scope stays as it was.
        public string Scope { get => scope; set { scopeFilter = SqlFilter.Compile(value); scope = value ?? ""; } }
        string scope = ""; Func<TGIS_Shape, bool> scopeFilter;
        public TGIS_ParamsSectionVector Params => ParamsList.Current;
        public TGIS_FieldInfoList Fields => FieldsList;
        public List<TGIS_Shape> Items => Shapes.Where(s => !s.IsDeleted).ToList();
        public int GetLastUid => lastUid;

        public TGIS_ShapeType SupportedShapes
        {
            get
            {
                if (DefaultShapeType != TGIS_ShapeType.Unknown) return DefaultShapeType;
                var s = Shapes.FirstOrDefault(x => !x.IsDeleted);
                return s?.ShapeType ?? TGIS_ShapeType.Unknown;
            }
        }
        public TGIS_DimensionType SupportedDimensions => DefaultDimension;

        public override TGIS_Extent Extent
        {
            get { if (!extentValid) RecalcExtent(); return extent.Copy(); }
            set { base.Extent = value; extentValid = true; }
        }
        public override void RecalcExtent()
        {
            var e = TGIS_Extent.NoWorld();
            foreach (var s in Shapes) if (!s.IsDeleted) e.Add(s.Extent);
            extent = e; extentValid = true;
        }
        internal void Touch(TGIS_Shape s) { if (s.detached) return; MustSave = true; extentValid = false; }

        // ---- fields ----
        public void AddField(string name, TGIS_FieldType type, int width, int decimals)
        {
            if (FindField(name) >= 0) return;
            // A deleted field of that name comes back in its old place, emptied, so field indexes stay.
            var old = FieldsList.FirstOrDefault(f => f.Deleted && string.Equals(f.NewName, name, StringComparison.OrdinalIgnoreCase));
            if (old != null) { old.Deleted = false; old.FieldType = type; old.Width = width; old.Decimal = decimals; foreach (var s in Shapes) s.Values.Remove(old.NewName); }
            else FieldsList.Add(new TGIS_FieldInfo { Name = name, NewName = name, FieldType = type, Width = width, Decimal = decimals });
            MustSave = true;
        }
        public void DeleteField(string name) { int i = FindField(name); if (i >= 0) { FieldsList[i].Deleted = true; MustSave = true; } }
        public int FindField(string name)
        {
            if (name == null) return -1;
            int i = FieldsList.FindIndex(f => !f.Deleted && string.Equals(f.NewName, name, StringComparison.OrdinalIgnoreCase));
            if (i < 0 && name.Length > 10) i = FieldsList.FindIndex(f => !f.Deleted && string.Equals(f.NewName, name.Substring(0, 10), StringComparison.OrdinalIgnoreCase));
            return i;
        }
        public TGIS_FieldInfo FieldInfo(int index) => FieldsList[index];
        public void ImportStructure(TGIS_LayerVector source)
        {
            if (source == null) return;
            foreach (var f in source.FieldsList) if (!f.Deleted && FindField(f.NewName) < 0) AddField(f.NewName, f.FieldType, f.Width, f.Decimal);
        }

        internal object ReadField(TGIS_Shape s, string name)
        {
            switch ((name ?? "").Trim().ToUpperInvariant())
            {
                case "GIS_UID": return s.Uid;
                case "GIS_AREA": return s.Area();
                case "GIS_LENGTH": return s.Length();
                case "GIS_SELECTED": return s.IsSelected;
            }
            int i = FindField(name);
            if (i < 0) return null;
            var f = FieldsList[i];
            s.Values.TryGetValue(f.NewName, out var v);
            if (v != null && !(v is DBNull)) return v;
            switch (f.FieldType)
            {
                case TGIS_FieldType.String: return "";
                case TGIS_FieldType.Boolean: return false;
                case TGIS_FieldType.Date: return DBNull.Value;
                default: return 0.0;
            }
        }
        internal void WriteField(TGIS_Shape s, string name, object value)
        {
            int i = FindField(name);
            if (i < 0) return;
            var f = FieldsList[i];
            s.Values[f.NewName] = Convert(f.FieldType, value);
            Touch(s);
        }
        static object Convert(TGIS_FieldType type, object v)
        {
            if (v == null || v is DBNull) return null;
            switch (type)
            {
                case TGIS_FieldType.String: return Geo.ToText(v);
                case TGIS_FieldType.Boolean:
                    if (v is bool b) return b;
                    var t = Geo.ToText(v).Trim().ToUpperInvariant();
                    return t == "TRUE" || t == "T" || t == "Y" || t == "1" || t == "WAHR";
                case TGIS_FieldType.Date:
                    if (v is DateTime d) return d;
                    return DateTime.TryParse(Geo.ToText(v), out d) ? (object)d : null;
                default:
                    if (v is string str && str.Trim().Length == 0) return null;
                    return Geo.ToDouble(v);
            }
        }

        // ---- shapes ----
        public TGIS_Shape CreateShape(TGIS_ShapeType type) => CreateShape(type, DefaultDimension);
        public TGIS_Shape CreateShape(TGIS_ShapeType type, TGIS_DimensionType dim)
        {
            if (type == TGIS_ShapeType.Unknown && DefaultShapeType != TGIS_ShapeType.Unknown) type = DefaultShapeType;
            if (dim == TGIS_DimensionType.Unknown) dim = DefaultDimension;
            var s = TGIS_Shape.Make(type, dim);
            Attach(s);
            return s;
        }
        void Attach(TGIS_Shape s)
        {
            s.Layer = this; s.detached = false; s.Uid = ++lastUid;
            Shapes.Add(s); byUid[s.Uid] = s;
            Touch(s);
        }
        public TGIS_Shape AddShape(TGIS_Shape shape) => AddShape(shape, true);
        public TGIS_Shape AddShape(TGIS_Shape shape, bool copyFields)
        {
            if (shape == null) return null;
            var type = shape.ShapeType;
            if (DefaultShapeType != TGIS_ShapeType.Unknown && (type == TGIS_ShapeType.Unknown || type == TGIS_ShapeType.Null)) type = DefaultShapeType;
            var s = TGIS_Shape.Make(type, shape.Dimension);
            s.CopyGeometry(shape);
            Attach(s);
            if (copyFields) s.CopyFields(shape);
            return s;
        }
        public object GetField(int uid, string name) => GetShape(uid)?.GetField(name);
        public void Delete(int uid) { var s = GetShape(uid); s?.Delete(); }
        public override TGIS_Shape GetShape(int uid) => byUid.TryGetValue(uid, out var s) && !s.IsDeleted ? s : null;
        public override void DeselectAll() { foreach (var s in Shapes) s.IsSelected = false; }

        /// <summary>
        /// This stub ignores skipDeleted and always leaves deleted shapes out, so FindFirst and
        /// Loop never return them. In TatukGIS, passing false includes deleted shapes.
        /// </summary>
        internal List<TGIS_Shape> Select(TGIS_Extent? ext, string query, TGIS_Shape shape, string de9im, bool skipDeleted)
        {
            var filter = SqlFilter.Compile(query);
            Geometry g = null; string pattern = null;
            if (shape != null && !string.IsNullOrEmpty(de9im))
            {
                g = shape.ToGeometry();
                pattern = de9im == "INTERSECT" ? de9im : de9im.PadRight(9, '*').Substring(0, 9);
            }
            var list = new List<TGIS_Shape>();
            foreach (var s in Shapes.ToList())
            {
                if (s.IsDeleted) continue;
                if (ext != null && !ext.Value.IsEmpty && !s.Extent.Intersects(ext.Value)) continue;
                if (scopeFilter != null && !scopeFilter(s) || filter != null && !filter(s)) continue;
                if (g != null)
                {
                    var sg = s.ToGeometry();
                    if (sg == null) continue;
                    if (pattern == "INTERSECT" ? !sg.Intersects(g) : !sg.Relate(g, pattern)) continue;
                }
                list.Add(s);
            }
            return list;
        }

        public TGIS_Shape FindFirst() => FindFirst(null, "", null, "", true);
        public TGIS_Shape FindFirst(TGIS_Extent extent, string query = "", TGIS_Shape shape = null, string de9im = "", bool skipDeleted = true)
            => FindFirst((TGIS_Extent?)extent, query, shape, de9im, skipDeleted);
        internal TGIS_Shape FindFirst(TGIS_Extent? extent, string query = "", TGIS_Shape shape = null, string de9im = "", bool skipDeleted = true)
        {
            found = Select(extent, query, shape, de9im, skipDeleted); foundPos = 0;
            return FindNext();
        }
        public TGIS_Shape FindNext()
        {
            if (found == null) return null;
            while (foundPos < found.Count) { var s = found[foundPos++]; if (!s.IsDeleted) return s; }
            return null;
        }
        public TGIS_LayerVectorEnumerator Loop() => new TGIS_LayerVectorEnumerator(Select(null, "", null, "", true));
        public TGIS_LayerVectorEnumerator Loop(TGIS_Extent extent, string query = "", TGIS_Shape shape = null, string de9im = "", bool skipDeleted = true)
            => new TGIS_LayerVectorEnumerator(Select(extent, query, shape, de9im, skipDeleted));
        public TGIS_LayerVectorEnumerator Loop(TGIS_Extent extent, string query, TGIS_Shape shape, bool skipDeleted)
            => Loop(extent, query, shape, "", skipDeleted);

        // Nearest shape within precision of the point.
        public TGIS_Shape Locate(TGIS_Point p, double precision)
        {
            TGIS_Shape best = null; double bestD = double.MaxValue;
            foreach (var s in Select(new TGIS_Extent(p.X - precision, p.Y - precision, p.X + precision, p.Y + precision), "", null, "", true))
            {
                double d = s.Distance(p);
                if (d <= precision && d < bestD) { best = s; bestD = d; }
            }
            return best;
        }
        // Nearest shape within precision of the point (only shape uid when uid is not -1); part and nearest point on it come back by reference.
        public TGIS_Shape LocateEx(TGIS_Point p, double precision, int uid, double distance, ref int part, ref TGIS_Point point)
        {
            TGIS_Shape best = null; double bestD = double.MaxValue;
            foreach (var s in Select(new TGIS_Extent(p.X - precision, p.Y - precision, p.X + precision, p.Y + precision), "", null, "", true))
            {
                if (uid >= 0 && s.Uid != uid) continue;
                for (int k = 0; k < s.GetNumParts; k++)
                {
                    TGIS_Point snap = default(TGIS_Point);
                    double d = s.Distance2Part(p, 0, k, ref snap);
                    if (d <= precision && d < bestD) { best = s; bestD = d; part = k; point = snap; }
                }
            }
            return best;
        }

        public void ImportLayer(TGIS_LayerVector source, TGIS_Extent extent, TGIS_ShapeType type) => ImportLayer(source, extent, type, "", false);
        public virtual void ImportLayer(TGIS_LayerVector source, TGIS_Extent extent, TGIS_ShapeType type, string query, bool truncated)
        {
            if (source == null) return;
            ImportStructure(source);
            if (CS == null || CS is TGIS_CSUnknownCoordinateSystem) CS = source.CS;
            foreach (var s in source.Select(extent, query, null, "", true))
                if (type == TGIS_ShapeType.Unknown || s.ShapeType == type) AddShape(s, true);
            RecalcExtent();
            SaveData();
        }
        public void ExportLayer(TGIS_LayerVector target, TGIS_Extent extent, TGIS_ShapeType type, string query, bool truncated)
            => target?.ImportLayer(this, extent, type, query, truncated);

        // Makes an empty layer of the given kind at path (replacing the file); fields added before stay.
        public virtual void Build(string path, TGIS_Extent extent, TGIS_ShapeType type) => Build(path, extent, type, TGIS_DimensionType.XY);
        public virtual void Build(string path, TGIS_Extent extent, TGIS_ShapeType type, TGIS_DimensionType dim)
        {
            Path = path; DefaultShapeType = type; DefaultDimension = dim;
            Shapes.Clear(); byUid.Clear(); lastUid = 0;
            if (string.IsNullOrEmpty(Name)) Name = System.IO.Path.GetFileNameWithoutExtension(path ?? "");
            extentValid = true;
            SaveData();
        }

        // Writes the layer's fields beside its file (.fld), one line each: name;type;width;decimals.
        public void ExportStructureToFLD()
        {
            File.WriteAllLines(System.IO.Path.ChangeExtension(FullPath, ".fld"),
                FieldsList.Where(f => !f.Deleted).Select(f => f.NewName + ";" + f.FieldType + ";" + f.Width + ";" + f.Decimal));
        }

        internal void OpenBeside()
        {
            if (string.IsNullOrEmpty(Name)) Name = System.IO.Path.GetFileNameWithoutExtension(FullPath);
            Unread = false;
            var shp = System.IO.Path.ChangeExtension(FullPath, ".shp");
            if (File.Exists(shp)) LoadShapefile(shp);
        }

        internal void Clear() { Shapes.Clear(); byUid.Clear(); FieldsList.Clear(); lastUid = 0; extent = TGIS_Extent.NoWorld(); extentValid = true; }

        // Loads shapes and fields from a NetTopologySuite reader of a shapefile.
        internal void LoadShapefile(string file)
        {
            Clear();
            // A polygon of fewer than three points (a vertical area is a line of two) is read as it stands, not refused.
            using (var reader = Shapefile.OpenRead(file, new ShapefileReaderOptions { GeometryBuilderMode = GeometryBuilderMode.IgnoreInvalidShapes }))
            {
                foreach (var f in reader.Fields)
                {
                    TGIS_FieldType t;
                    switch (f.FieldType)
                    {
                        case DbfType.Character: t = TGIS_FieldType.String; break;
                        case DbfType.Logical: t = TGIS_FieldType.Boolean; break;
                        case DbfType.Date: t = TGIS_FieldType.Date; break;
                        case DbfType.Float: t = TGIS_FieldType.Float; break;
                        default: t = f.NumericScale > 0 ? TGIS_FieldType.Float : TGIS_FieldType.Number; break;
                    }
                    FieldsList.Add(new TGIS_FieldInfo { Name = f.Name, NewName = f.Name, FieldType = t, Width = f.Length, Decimal = f.NumericScale });
                }
                var st = reader.ShapeType;
                DefaultShapeType = st == ShapeType.Point || st == ShapeType.PointM || st == ShapeType.PointZM ? TGIS_ShapeType.Point
                    : st == ShapeType.MultiPoint || st == ShapeType.MultiPointM || st == ShapeType.MultiPointZM ? TGIS_ShapeType.MultiPoint
                    : st == ShapeType.PolyLine || st == ShapeType.PolyLineM || st == ShapeType.PolyLineZM ? TGIS_ShapeType.Arc
                    : st == ShapeType.MultiPatch ? TGIS_ShapeType.MultiPatch
                    : st == ShapeType.NullShape ? TGIS_ShapeType.Unknown : TGIS_ShapeType.Polygon;
                DefaultDimension = st.ToString().EndsWith("ZM") || st == ShapeType.MultiPatch ? TGIS_DimensionType.XYZ
                    : st.ToString().EndsWith("M") ? TGIS_DimensionType.XYM : TGIS_DimensionType.XY;
                while (reader.Read(out bool deleted))
                {
                    var s = TGIS_Shape.Make(DefaultShapeType, DefaultDimension);
                    s.FromGeometry(reader.Geometry);
                    // Such a ring was written filled up to four points with copies of its first point (ToGeometry); the copies go again.
                    if (s.ShapeType == TGIS_ShapeType.Polygon)
                        foreach (var part in s.Parts)
                            while (part.Count > 1 && Same(part[part.Count - 1], part[0]) && Same(part[part.Count - 1], part[part.Count - 2])) part.RemoveAt(part.Count - 1);
                    s.Layer = this; s.Uid = ++lastUid;
                    Shapes.Add(s); byUid[s.Uid] = s;
                    foreach (var f in reader.Fields)
                    {
                        var v = f.Value;
                        if (v is string str) v = str.TrimEnd();
                        s.Values[f.Name] = v;
                    }
                    if (deleted) s.IsDeleted = true;
                }
            }
            RecalcExtent();
            MustSave = false;
        }

        static bool Same(TGIS_Point3D a, TGIS_Point3D b) => a.X == b.X && a.Y == b.Y && a.Z == b.Z;

        // Writes the live shapes and fields as a shapefile (.shp/.shx/.dbf).
        internal void SaveShapefile(string file)
        {
            var dir = System.IO.Path.GetDirectoryName(file);
            if (!string.IsNullOrEmpty(dir)) Directory.CreateDirectory(dir);
            var live = Shapes.Where(s => !s.IsDeleted && s.GetNumPoints > 0).ToList();
            var type = DefaultShapeType != TGIS_ShapeType.Unknown ? DefaultShapeType : (live.FirstOrDefault()?.ShapeType ?? TGIS_ShapeType.Point);
            bool z = DefaultDimension == TGIS_DimensionType.XYZ || DefaultDimension == TGIS_DimensionType.XYZM || live.Any(s => s.HasZ);
            ShapeType st;
            switch (type)
            {
                case TGIS_ShapeType.Point: st = z ? ShapeType.PointZM : ShapeType.Point; break;
                case TGIS_ShapeType.MultiPoint: st = z ? ShapeType.MultiPointZM : ShapeType.MultiPoint; break;
                case TGIS_ShapeType.Arc: st = z ? ShapeType.PolyLineZM : ShapeType.PolyLine; break;
                default: st = z ? ShapeType.PolygonZM : ShapeType.Polygon; break;
            }
            var fields = new List<DbfField>();
            var used = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
            var map = new List<(TGIS_FieldInfo info, DbfField field)>();
            foreach (var f in FieldsList.Where(f => !f.Deleted))
            {
                var n = f.NewName.Length > 10 ? f.NewName.Substring(0, 10) : f.NewName;
                if (!used.Add(n)) continue;
                DbfField df;
                switch (f.FieldType)
                {
                    case TGIS_FieldType.String:
                        int len = live.Select(x => x.Values.TryGetValue(f.NewName, out var sv) && sv != null ? Geo.ToText(sv).Length : 0).DefaultIfEmpty(0).Max();
                        df = new DbfCharacterField(n, Math.Max(1, Math.Min(254, Math.Max(f.Width, len)))); break;
                    case TGIS_FieldType.Boolean: df = new DbfLogicalField(n); break;
                    case TGIS_FieldType.Date: df = new DbfDateField(n); break;
                    default:
                        int w = Math.Max(f.Width, 1), d = Math.Max(f.Decimal, 0);
                        if (f.FieldType == TGIS_FieldType.Float && d == 0) { d = 6; w = Math.Max(w, 19); }
                        foreach (var x in live) if (x.Values.TryGetValue(f.NewName, out var nv) && nv != null && !(nv is DBNull)) w = Math.Max(w, Geo.ToDouble(nv).ToString("F" + d, CultureInfo.InvariantCulture).Length);
                        if (w > 19) w = 19; if (d >= w - 1) d = Math.Max(0, w - 2);
                        df = new DbfNumericDoubleField(n, w, d); break;
                }
                fields.Add(df); map.Add((f, df));
            }
            if (fields.Count == 0) { var id = new DbfNumericInt32Field("_DUMMY"); fields.Add(id); }
            using (var writer = Shapefile.OpenWrite(file, new ShapefileWriterOptions(st, fields.ToArray())))
            {
                foreach (var s in live)
                {
                    var g = s.ShapeType == type || type == TGIS_ShapeType.Polygon && s.ShapeType == TGIS_ShapeType.MultiPatch ? s.ToGeometry() : s.CloneAs(type).ToGeometry();
                    if (type == TGIS_ShapeType.Point && g is MultiPoint mp) g = mp.GetGeometryN(0);
                    if (type == TGIS_ShapeType.MultiPoint && g is NetTopologySuite.Geometries.Point pt) g = Geo.Factory.CreateMultiPoint(new[] { pt });
                    writer.Geometry = g;
                    foreach (var (info, field) in map)
                    {
                        s.Values.TryGetValue(info.NewName, out var v);
                        if (v is DBNull) v = null;
                        if (field is DbfNumericDoubleField) field.Value = v == null || Geo.ToDouble(v).ToString("F" + field.NumericScale, CultureInfo.InvariantCulture).Length > field.Length ? (double?)null : Geo.ToDouble(v);
                        else if (field is DbfCharacterField) { var t = v == null ? null : Geo.ToText(v); if (t != null && t.Length > 254) t = t.Substring(0, 254); field.Value = t; }
                        else if (field is DbfLogicalField) field.Value = v == null ? (bool?)null : (v is bool b ? b : Geo.ToDouble(v) != 0);
                        else if (field is DbfDateField) field.Value = v as DateTime?;
                    }
                    if (map.Count == 0) fields[0].Value = s.Uid;
                    writer.Write();
                }
            }
            BlankEmptyFields(System.IO.Path.ChangeExtension(file, ".dbf"));
            MustSave = false;
        }

        // The writer leaves a field without a value as NUL bytes; dBase writes blanks there.
        static void BlankEmptyFields(string dbf)
        {
            var b = File.ReadAllBytes(dbf);
            int records = BitConverter.ToInt32(b, 4), header = BitConverter.ToUInt16(b, 8), size = BitConverter.ToUInt16(b, 10);
            var fields = new List<(int at, int length)>();
            for (int f = 32, at = 1; b[f] != 0x0D; at += b[f + 16], f += 32) fields.Add((at, b[f + 16]));
            // A written value is padded with blanks, so a field that starts with a NUL byte holds none.
            for (int r = 0; r < records; r++)
                foreach (var (at, length) in fields)
                {
                    int o = header + r * size + at;
                    if (b[o] == 0) for (int i = o; i < o + length; i++) b[i] = (byte)' ';
                }
            File.WriteAllBytes(dbf, b);
        }
    }

    // Shapefile layer: the vector model read from and saved to .shp/.dbf.
    public class TGIS_LayerSHP : TGIS_LayerVector
    {
        public override void Open()
        {
            if (string.IsNullOrEmpty(Name)) Name = System.IO.Path.GetFileNameWithoutExtension(FullPath);
            if (File.Exists(FullPath)) LoadShapefile(FullPath);
            else throw new FileNotFoundException("File not found: " + Path, Path);
        }
        public override void SaveData() { if (!string.IsNullOrEmpty(Path)) SaveShapefile(FullPath); }
        public override void RevertAll() { if (File.Exists(FullPath)) LoadShapefile(FullPath); }
    }

    // Other vector formats (direct descendants of TGIS_LayerVector, as the program compares BaseType names): their own
    // format is not parsed; Open reads a shapefile of the same name beside the file when there is one. GML and OSM: Readers.cs.
    public class TGIS_LayerDXF : TGIS_LayerVector { public override void Open() => OpenBeside(); }
    public class TGIS_LayerDGN : TGIS_LayerVector { public override void Open() => OpenBeside(); }
    public class TGIS_LayerMIF : TGIS_LayerVector { public override void Open() => OpenBeside(); }
    public class TGIS_LayerWFS : TGIS_LayerVector { public override void Open() => OpenBeside(); }

    // Triangulation of the points of a layer (Delaunay triangles / Voronoi cells as polygons).
    public class TGIS_LayerDelaunay : TGIS_LayerVector
    {
        public override void ImportLayer(TGIS_LayerVector source, TGIS_Extent extent, TGIS_ShapeType type, string query, bool truncated)
        {
            if (source == null) return;
            ImportStructure(source);
            var pts = source.Select(extent, query, null, "", true);
            var coords = new List<Coordinate>();
            foreach (var s in pts) for (int p = 0; p < s.GetNumParts; p++) for (int i = 0; i < s.GetPartSize(p); i++) { var q = s.GetPoint3D(p, i); coords.Add(new CoordinateZ(q.X, q.Y, q.Z)); }
            var b = new NetTopologySuite.Triangulate.DelaunayTriangulationBuilder();
            b.SetSites(coords);
            var tris = b.GetTriangles(Geo.Factory);
            for (int i = 0; i < tris.NumGeometries; i++)
            {
                var s = CreateShape(TGIS_ShapeType.Polygon, TGIS_DimensionType.XYZ);
                s.FromGeometry(tris.GetGeometryN(i));
            }
            RecalcExtent();
        }
    }
    /// <summary>
    /// This stub adds no behaviour, so importing into this layer copies shapes as they are.
    /// TatukGIS builds Voronoi cells from the imported points.
    /// </summary>
    public class TGIS_LayerVoronoi : TGIS_LayerVector { }

    // Raster layer: a grid of values (image brightness, or grid heights for GRD).
    public class TGIS_LayerPixel : TGIS_LayerAbstract
    {
        internal float[][] Values;
        Bitmap picture; bool image; object drawnZones;
        // What the viewer draws: the image itself, or the grid in the colours of its value zones (cells in none are
        // left clear), without zones in grey from its lowest to its highest value.
        internal Bitmap Picture
        {
            get
            {
                var zones = ParamsList.AltitudeMapZones;
                if (Values == null || BitWidth == 0 || picture != null && (image || drawnZones == zones)) return picture;
                drawnZones = zones;
                double lo = MinHeight, span = Math.Max(MaxHeight - lo, 1e-9);
                int w = BitWidth, h = BitHeight;
                var argb = new int[w * h];
                for (int y = 0; y < h; y++)
                    for (int x = 0; x < w; x++)
                    {
                        double v = Values[y][x];
                        int g = (int)Math.Round(255 * (v - lo) / span);
                        argb[y * w + x] = v == NoDataValue ? 0 : zones.Count == 0 ? Color.FromArgb(g, g, g).ToArgb()
                            : zones.Where(z => v >= z.Low && v <= z.High).Select(z => z.Color.ToArgb()).FirstOrDefault();
                    }
                var bmp = new Bitmap(w, h, System.Drawing.Imaging.PixelFormat.Format32bppArgb);
                var data = bmp.LockBits(new Rectangle(0, 0, w, h), System.Drawing.Imaging.ImageLockMode.WriteOnly, bmp.PixelFormat);
                for (int y = 0; y < h; y++) System.Runtime.InteropServices.Marshal.Copy(argb, y * w, data.Scan0 + y * data.Stride, w);
                bmp.UnlockBits(data);
                return picture = bmp;
            }
            set => picture = value;
        }
        public TGIS_ParamsSectionPixel Params { get; } = new TGIS_ParamsSectionPixel();
        public int BitWidth => Values != null && Values.Length > 0 ? Values[0].Length : 0;
        public int BitHeight => Values?.Length ?? 0;
        public double NoDataValue { get; set; } = -9999;
        public double MinHeight => Values == null ? 0 : Values.SelectMany(r => r).Where(v => v != NoDataValue).DefaultIfEmpty(0).Min();
        public double MaxHeight => Values == null ? 0 : Values.SelectMany(r => r).Where(v => v != NoDataValue).DefaultIfEmpty(0).Max();
        public override void RecalcExtent() { }

        public override void Open()
        {
            if (string.IsNullOrEmpty(Name)) Name = System.IO.Path.GetFileNameWithoutExtension(FullPath);
            if (!File.Exists(FullPath)) throw new FileNotFoundException("File not found: " + Path, Path);
            using (var img = new Bitmap(FullPath))
            {
                Picture = new Bitmap(img); image = true;
                Values = new float[img.Height][];
                for (int y = 0; y < img.Height; y++)
                {
                    Values[y] = new float[img.Width];
                    // Only the green channel of each pixel is kept as its value. Locate on an
                    // image layer therefore reports a grey made from that channel, whereas
                    // TatukGIS reports the pixel's colour.
                    for (int x = 0; x < img.Width; x++) Values[y][x] = img.GetPixel(x, y).G;
                }
                // World file beside the image gives the placement; else one unit per pixel.
                var wf = FindWorldFile();
                if (wf != null)
                {
                    var n = File.ReadAllLines(wf).Where(l => l.Trim().Length > 0).Select(l => double.Parse(l.Trim(), CultureInfo.InvariantCulture)).ToArray();
                    double x0 = n[4] - n[0] / 2, y1 = n[5] - n[3] / 2;
                    extent = new TGIS_Extent(x0, y1 + n[3] * img.Height, x0 + n[0] * img.Width, y1);
                }
                else extent = new TGIS_Extent(0, 0, img.Width, img.Height);
            }
        }
        string FindWorldFile()
        {
            var ext = System.IO.Path.GetExtension(FullPath);
            foreach (var e in new[] { ext.Length > 2 ? "." + ext[1] + ext[ext.Length - 1] + "w" : ".wld", ext + "w", ".wld" })
            {
                var f = System.IO.Path.ChangeExtension(FullPath, e);
                if (File.Exists(f)) return f;
            }
            return null;
        }

        // The grid of values covering the extent (rows from the top), allocated when not given.
        public void GetGrid(TGIS_Extent ext, ref float[][] grid)
        {
            if (Values == null) return;
            int rows = BitHeight, cols = BitWidth;
            if (grid == null) { grid = new float[rows][]; for (int r = 0; r < rows; r++) grid[r] = new float[cols]; }
            double cw = (extent.XMax - extent.XMin) / cols, ch = (extent.YMax - extent.YMin) / rows;
            for (int r = 0; r < grid.Length; r++)
                for (int c = 0; c < grid[r].Length; c++)
                {
                    double x = ext.XMin + (c + 0.5) * (ext.XMax - ext.XMin) / grid[r].Length;
                    double y = ext.YMax - (r + 0.5) * (ext.YMax - ext.YMin) / grid.Length;
                    int cc = (int)Math.Floor((x - extent.XMin) / cw), rr = (int)Math.Floor((extent.YMax - y) / ch);
                    grid[r][c] = cc >= 0 && cc < cols && rr >= 0 && rr < rows ? Values[rr][cc] : (float)NoDataValue;
                }
        }

        // Value at a map point: true when the point lies on the raster and the value is not no-data.
        public bool Locate(TGIS_Point p, ref TGIS_RGBTriple rgb, ref double[] values, ref bool isActive)
        {
            isActive = false;
            if (Values == null || !TGIS_Utils.GisIsPointInsideExtent(p, extent)) return false;
            int cols = BitWidth, rows = BitHeight;
            int c = Math.Min(cols - 1, (int)((p.X - extent.XMin) / (extent.XMax - extent.XMin) * cols));
            int r = Math.Min(rows - 1, (int)((extent.YMax - p.Y) / (extent.YMax - extent.YMin) * rows));
            double v = Values[r][c];
            values = new[] { v };
            if (rgb == null) rgb = new TGIS_RGBTriple();
            rgb.R = rgb.G = rgb.B = (byte)Math.Max(0, Math.Min(255, v));
            isActive = v != NoDataValue;
            return isActive;
        }

        // Moves the layer step places down the viewer's legend (earlier in the drawing order); a negative step moves it up.
        public void Move(int step)
        {
            var items = Viewer?.Items;
            int i = items?.IndexOf(this) ?? -1;
            if (i < 0) return;
            items.RemoveAt(i);
            items.Insert(Math.Max(0, Math.Min(items.Count, i - step)), this);
            Viewer.Invalidate();
        }

        // ASCII grid: ncols/nrows/xllcorner|xllcenter/yll.../cellsize/NODATA_value, then the rows from the top.
        internal void OpenAsciiGrid()
        {
            if (string.IsNullOrEmpty(Name)) Name = System.IO.Path.GetFileNameWithoutExtension(FullPath);
            if (!File.Exists(FullPath)) throw new FileNotFoundException("File not found: " + Path, Path);
            var header = new Dictionary<string, double>(StringComparer.OrdinalIgnoreCase);
            var vals = new List<float>();
            foreach (var line in File.ReadLines(FullPath))
            {
                var parts = line.Split(new[] { ' ', '\t', ';' }, StringSplitOptions.RemoveEmptyEntries);
                if (parts.Length == 0) continue;
                if (parts.Length == 2 && char.IsLetter(parts[0][0]) && vals.Count == 0) { header[parts[0]] = double.Parse(parts[1], CultureInfo.InvariantCulture); continue; }
                foreach (var s in parts) vals.Add(float.Parse(s, CultureInfo.InvariantCulture));
            }
            int cols = (int)header["ncols"], rows = (int)header["nrows"];
            double cs = header["cellsize"];
            double x0 = header.ContainsKey("xllcorner") ? header["xllcorner"] : header["xllcenter"] - cs / 2;
            double y0 = header.ContainsKey("yllcorner") ? header["yllcorner"] : header["yllcenter"] - cs / 2;
            if (header.TryGetValue("NODATA_value", out var nd)) NoDataValue = nd;
            picture = null;
            Values = new float[rows][];
            for (int r = 0; r < rows; r++) { Values[r] = new float[cols]; for (int c = 0; c < cols && r * cols + c < vals.Count; c++) Values[r][c] = vals[r * cols + c]; }
            extent = new TGIS_Extent(x0, y0, x0 + cols * cs, y0 + rows * cs);
        }

    }

    // ASCII grid layers (ArcInfo/ADF/BIL stand in the same way), direct descendants of TGIS_LayerPixel.
    public class TGIS_LayerGRD : TGIS_LayerPixel { public override void Open() => OpenAsciiGrid(); }
    public class TGIS_LayerADF : TGIS_LayerPixel { public override void Open() => OpenAsciiGrid(); }
    public class TGIS_LayerBIL : TGIS_LayerPixel { public override void Open() => OpenAsciiGrid(); }
    public class TGIS_LayerBMP : TGIS_LayerPixel { }
    public class TGIS_LayerJPG : TGIS_LayerPixel { }
    public class TGIS_LayerPNG : TGIS_LayerPixel { }
    public class TGIS_LayerGIF : TGIS_LayerPixel { }
    public class TGIS_LayerTIFF : TGIS_LayerPixel { }
    /// <summary>
    /// This layer and the two below inherit the Open that reads through System.Drawing's Bitmap,
    /// which cannot decode IMG, ECW or MrSID files, so opening one throws in this stub. TatukGIS
    /// reads these formats.
    /// </summary>
    public class TGIS_LayerIMG : TGIS_LayerPixel { }
    public class TGIS_LayerECW : TGIS_LayerPixel { }
    public class TGIS_LayerMrSID : TGIS_LayerPixel { }
    // Web map layers hold their path and draw nothing. Their extent is the world in longitude/latitude (EPSG:4326): for a
    // tile service the square world of its tiles (latitudes to +-85.0511), for a WMS, whose own extent only its service
    // could tell, the whole globe.
    public class TGIS_LayerWMS : TGIS_LayerPixel
    {
        public override void Open() { if (string.IsNullOrEmpty(Name)) Name = "WMS"; CS = TGIS_CSFactory.ByEPSG(4326); extent = new TGIS_Extent(-180, -90, 180, 90); }
    }
    public class TGIS_LayerWebTiles : TGIS_LayerPixel
    {
        public override void Open() { if (string.IsNullOrEmpty(Name)) Name = "WebTiles"; CS = TGIS_CSFactory.ByEPSG(4326); extent = new TGIS_Extent(-180, -85.0511287798066, 180, 85.0511287798066); }
    }
}
