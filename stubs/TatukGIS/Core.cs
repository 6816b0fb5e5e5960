// Stand-in for the TatukGIS GIS library, written from the program's calls: points, extents, enums, helpers, parameters.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.IO;
using NetTopologySuite.Geometries;

namespace TatukGIS.NDK
{
    public enum TGIS_ShapeType { Unknown = 1, Null = 2, Point = 4, MultiPoint = 8, Arc = 16, Polygon = 32, Area = 32, Complex = 64, MultiPatch = 128 }
    public enum TGIS_FieldType { String, Number, Float, Boolean, Date }
    public enum TGIS_Lock { None, Extent, Viewer, Internal }
    public enum TGIS_ViewerMode { Select, Drag, Zoom, ZoomEx, Edit, UserDefined, Selection, None }
    public enum TGIS_BrushStyle { Solid, Clear, DiagCross }
    public enum TGIS_PenStyle { Solid, Clear }
    public enum TGIS_MarkerStyle { Box, Circle, Cross, TriangleDown }
    public enum TGIS_LabelAlignment { Left, Center, Right }
    public enum TGIS_EditorModeEx { Auto, Natural }
    public enum TGIS_TopologyCombineType { TGIS_CombineUnion, TGIS_CombineIntersection, TGIS_CombineDifference }
    public enum TGIS_Device { Auto, Gdi, Direct2D }
    public enum TGIS_MultiUser { Default, SingleUser, MultiUser }
    public enum TGIS_GridClass { Float }

    // A value type as the program treats it (declared without New, then its X and Y set).
    public struct TGIS_Point
    {
        public double X, Y;
        public TGIS_Point(double x, double y) { X = x; Y = y; }
        public override string ToString() => X.ToString(CultureInfo.InvariantCulture) + " " + Y.ToString(CultureInfo.InvariantCulture);
    }

    // A value type like TGIS_Point (declared without New, then its X, Y and Z set).
    public struct TGIS_Point3D
    {
        public double X, Y, Z, M;
        public TGIS_Point3D(double x, double y, double z, double m) { X = x; Y = y; Z = z; M = m; }
    }

    // A shape's dimension: compared with its members and with their numbers (Unknown 1, XY 2, XYZ 4, XYM 8, XYZM 16);
    // its name is "Dimension type: " followed by the member's name.
    public struct TGIS_DimensionType : IEquatable<TGIS_DimensionType>
    {
        readonly int value;
        TGIS_DimensionType(int v) { value = v; }
        public static readonly TGIS_DimensionType Unknown = new TGIS_DimensionType(1), XY = new TGIS_DimensionType(2),
            XYZ = new TGIS_DimensionType(4), XYM = new TGIS_DimensionType(8), XYZM = new TGIS_DimensionType(16);
        public static implicit operator int(TGIS_DimensionType d) => d.value;
        public static explicit operator TGIS_DimensionType(int v) => new TGIS_DimensionType(v);
        public static bool operator ==(TGIS_DimensionType a, TGIS_DimensionType b) => a.value == b.value;
        public static bool operator !=(TGIS_DimensionType a, TGIS_DimensionType b) => a.value != b.value;
        public bool Equals(TGIS_DimensionType other) => value == other.value;
        public override bool Equals(object obj) => obj is TGIS_DimensionType d && d.value == value;
        public override int GetHashCode() => value;
        public override string ToString()
        {
            switch (value)
            {
                case 1: return "Dimension type: Unknown";
                case 2: return "Dimension type: XY";
                case 4: return "Dimension type: XYZ";
                case 8: return "Dimension type: XYM";
                case 16: return "Dimension type: XYZM";
                default: return "Dimension type: " + value;
            }
        }
    }

    // A value type as the program treats it: extents are passed as Nothing (all zero) and copied on assignment.
    public struct TGIS_Extent
    {
        public double XMin, YMin, XMax, YMax;
        public TGIS_Extent(double xmin, double ymin, double xmax, double ymax) { XMin = xmin; YMin = ymin; XMax = xmax; YMax = ymax; }
        internal TGIS_Extent Copy() => new TGIS_Extent(XMin, YMin, XMax, YMax);
        internal bool IsEmpty => XMin > XMax || YMin > YMax;
        internal static TGIS_Extent NoWorld() => new TGIS_Extent(double.MaxValue, double.MaxValue, -double.MaxValue, -double.MaxValue);
        internal void Add(double x, double y) { XMin = Math.Min(XMin, x); YMin = Math.Min(YMin, y); XMax = Math.Max(XMax, x); YMax = Math.Max(YMax, y); }
        internal void Add(TGIS_Extent e) { if (!e.IsEmpty) { Add(e.XMin, e.YMin); Add(e.XMax, e.YMax); } }
        internal bool Intersects(TGIS_Extent e) => !(e.XMin > XMax || e.XMax < XMin || e.YMin > YMax || e.YMax < YMin);
        internal Envelope ToEnvelope() => new Envelope(XMin, XMax, YMin, YMax);
    }

    public class TGIS_PointList : List<TGIS_Point>
    {
        public TGIS_Point Items(int i) => this[i];
    }

    public class TGIS_RGBTriple { public byte R, G, B; }

    public class TGIS_Strings : List<string> { }

    // Constants and helper functions the program calls on TGIS_Utils (also imported as a module).
    public class TGIS_Utils
    {
        public static TGIS_Point GisPoint(double x, double y) => new TGIS_Point(x, y);
        public static TGIS_Point3D GisPoint3D(double x, double y, double z) => new TGIS_Point3D(x, y, z, 0);
        public static TGIS_Point3D GisPoint3D(double x, double y, double z, double m) => new TGIS_Point3D(x, y, z, m);
        public static TGIS_Point GisPoint2DFrom3D(TGIS_Point3D p) => new TGIS_Point(p.X, p.Y);
        public static TGIS_Extent GisExtent(double xmin, double ymin, double xmax, double ymax) => new TGIS_Extent(xmin, ymin, xmax, ymax);
        public static TGIS_Extent GisWholeWorld() => new TGIS_Extent(-1e300, -1e300, 1e300, 1e300);
        public static TGIS_Extent GisMaxExtent(TGIS_Extent a, TGIS_Extent b) { var e = TGIS_Extent.NoWorld(); e.Add(a); e.Add(b); return e; }
        public static double GisLineLength(TGIS_Point a, TGIS_Point b) => Math.Sqrt((a.X - b.X) * (a.X - b.X) + (a.Y - b.Y) * (a.Y - b.Y));
        public static double GisPoint2Point(TGIS_Point a, TGIS_Point b) => GisLineLength(a, b);
        public static bool GisIsSamePoint(TGIS_Point a, TGIS_Point b) => a.X == b.X && a.Y == b.Y;
        public static bool GisIsPointInsideExtent(TGIS_Point p, TGIS_Extent e) => p.X >= e.XMin && p.X <= e.XMax && p.Y >= e.YMin && p.Y <= e.YMax;
        public static bool GisIsPointInsidePolygon(TGIS_Point p, TGIS_Shape shape)
        {
            if (shape == null) return false;
            var g = shape.ToGeometry();
            return g != null && g.Covers(Geo.Factory.CreatePoint(new Coordinate(p.X, p.Y)));
        }
        public static double GisEncodeLatitude(double deg, double min, double sec) => deg + min / 60.0 + sec / 3600.0;
        public static double GisEncodeLongitude(double deg, double min, double sec) => deg + min / 60.0 + sec / 3600.0;
        public static Color GIS_RENDER_COLOR => Color.FromArgb(1, 2, 3, 4);
        public static string GIS_RELATE_INTERSECT => "INTERSECT";
        public static string GIS_RELATE_INTERSECT_INTERIOR_INTERIOR => "T********";
        public static string GIS_RELATE_EQUALITY => "T*F**FFF*";
        public static string GIS_RELATE_WITHIN => "T*F**F***";

        public static TGIS_LayerAbstract GisCreateLayer(string name, string path)
        {
            // Only the extensions below are recognised, each mapped to one layer class, and any
            // other extension gives null, while TatukGIS reads many more formats.
            string ext = System.IO.Path.GetExtension(path ?? "").ToLowerInvariant();
            TGIS_LayerAbstract l;
            switch (ext)
            {
                case ".shp": l = new TGIS_LayerSHP(); break;
                case ".grd": case ".asc": l = new TGIS_LayerGRD(); break;
                case ".dxf": l = new TGIS_LayerDXF(); break;
                case ".gml": l = new TGIS_LayerGML(); break;
                case ".mif": case ".tab": l = new TGIS_LayerMIF(); break;
                case ".dgn": l = new TGIS_LayerDGN(); break;
                case ".bmp": l = new TGIS_LayerBMP(); break;
                case ".jpg": case ".jpeg": l = new TGIS_LayerJPG(); break;
                case ".png": l = new TGIS_LayerPNG(); break;
                case ".gif": l = new TGIS_LayerGIF(); break;
                case ".tif": case ".tiff": l = new TGIS_LayerTIFF(); break;
                default: return null;
            }
            l.Path = path; l.Unread = true;
            l.Name = string.IsNullOrEmpty(name) ? System.IO.Path.GetFileNameWithoutExtension(path) : name;
            return l;
        }

        // Contour lines of a grid layer into a vector layer, one arc per segment at each level, the level in field zField.
        public static void GisGenerateContour(TGIS_LayerPixel grid, double step, double start, int count, double[] levels, bool useLevels,
            double noData, TGIS_LayerVector target, string zField, bool smooth)
        {
            var values = grid.Values;
            if (values == null || target == null) return;
            var lev = new List<double>();
            if (useLevels && levels != null && levels.Length > 0) lev.AddRange(levels);
            else if (step > 0) for (double v = start; v <= grid.MaxHeight; v += step) lev.Add(v);
            if (target.FindField(zField) < 0) target.AddField(zField, TGIS_FieldType.Float, 10, 2);
            int rows = values.Length, cols = rows > 0 ? values[0].Length : 0;
            double cw = (grid.Extent.XMax - grid.Extent.XMin) / Math.Max(cols, 1), ch = (grid.Extent.YMax - grid.Extent.YMin) / Math.Max(rows, 1);
            Func<int, int, TGIS_Point> centre = (r, c) => new TGIS_Point(grid.Extent.XMin + (c + 0.5) * cw, grid.Extent.YMax - (r + 0.5) * ch);
            var merger = new NetTopologySuite.Operation.Linemerge.LineMerger();
            foreach (var level in lev)
            {
                for (int r = 0; r < rows - 1; r++)
                    for (int c = 0; c < cols - 1; c++)
                    {
                        double[] v = { values[r][c], values[r][c + 1], values[r + 1][c + 1], values[r + 1][c] };
                        if (Array.Exists(v, x => x == noData)) continue;
                        TGIS_Point[] p = { centre(r, c), centre(r, c + 1), centre(r + 1, c + 1), centre(r + 1, c) };
                        var cut = new List<TGIS_Point>();
                        for (int k = 0; k < 4; k++)
                        {
                            double a = v[k], b = v[(k + 1) % 4];
                            if ((a < level) != (b < level))
                            {
                                double t = (level - a) / (b - a);
                                var pa = p[k]; var pb = p[(k + 1) % 4];
                                cut.Add(new TGIS_Point(pa.X + t * (pb.X - pa.X), pa.Y + t * (pb.Y - pa.Y)));
                            }
                        }
                        for (int k = 0; k + 1 < cut.Count; k += 2)
                            merger.Add(Geo.Factory.CreateLineString(new[] { new Coordinate(cut[k].X, cut[k].Y), new Coordinate(cut[k + 1].X, cut[k + 1].Y) }));
                    }
                // Segments of one level joined into lines (closed rings where the contour closes).
                foreach (LineString line in merger.GetMergedLineStrings())
                {
                    var s = target.CreateShape(TGIS_ShapeType.Arc);
                    s.AddPart();
                    foreach (var c in line.Coordinates) s.AddPoint3D(new TGIS_Point3D(c.X, c.Y, level, 0));
                    s.SetField(zField, level);
                }
                merger = new NetTopologySuite.Operation.Linemerge.LineMerger();
            }
        }
    }

    internal static class Geo
    {
        internal static readonly GeometryFactory Factory = new GeometryFactory();
        internal static double ToDouble(object v)
        {
            if (v == null || v is DBNull) return 0;
            if (v is bool b) return b ? 1 : 0;
            if (v is IConvertible && !(v is string)) return Convert.ToDouble(v, CultureInfo.InvariantCulture);
            var s = v.ToString().Trim();
            if (double.TryParse(s, NumberStyles.Float, CultureInfo.InvariantCulture, out var d)) return d;
            if (double.TryParse(s, NumberStyles.Float, CultureInfo.CurrentCulture, out d)) return d;
            return 0;
        }
        internal static bool IsNumber(object v, out double d)
        {
            d = 0;
            if (v == null || v is DBNull) return false;
            if (v is string s) return double.TryParse(s.Trim(), NumberStyles.Float, CultureInfo.InvariantCulture, out d);
            if (v is bool) return false;
            if (v is IConvertible && !(v is DateTime)) { d = Convert.ToDouble(v, CultureInfo.InvariantCulture); return true; }
            return false;
        }
        internal static string ToText(object v)
        {
            if (v == null || v is DBNull) return "";
            if (v is IFormattable f) return f.ToString(null, CultureInfo.InvariantCulture);
            return v.ToString();
        }
    }

    // Coordinate systems carry their EPSG code only; conversions leave coordinates as they are.
    public class TGIS_CSCoordinateSystem
    {
        public int EPSG { get; set; }
        /// <summary>
        /// This gives just "EPSG:" and the code, or an empty string for codes of 0 or less, rather
        /// than the coordinate system's well-known text as TatukGIS does.
        /// </summary>
        public string WKT => EPSG > 0 ? "EPSG:" + EPSG : "";
        public string DescriptionEx { get; set; }
        public bool ReversedCoordinates { get; set; }
        /// <summary>
        /// Both the target system and this one are ignored, while TatukGIS reprojects the point
        /// from this system into the target.
        /// </summary>
        public TGIS_Point ToCS(TGIS_CSCoordinateSystem target, TGIS_Point p) => new TGIS_Point(p.X, p.Y);
    }
    public class TGIS_CSUnknownCoordinateSystem : TGIS_CSCoordinateSystem { }
    public static class TGIS_CSFactory
    {
        public static TGIS_CSCoordinateSystem ByEPSG(int code) => new TGIS_CSCoordinateSystem { EPSG = code };
    }
    public class TGIS_CSUnits { public string DescriptionEx { get; set; } }
    public class TGIS_CSUnitsList
    {
        /// <summary>
        /// The text is only stored as the description, while TatukGIS looks the units up from the
        /// well-known text.
        /// </summary>
        public TGIS_CSUnits ByWKT(string wkt) => new TGIS_CSUnits { DescriptionEx = wkt };
    }

    // Display parameters: held as set, used by the simple drawing only for colours and queries.
    public class TGIS_ParamsFeature
    {
        public Color Color { get; set; } = Color.Gray;
        public Color OutlineColor { get; set; } = Color.Black;
        public int OutlineWidth { get; set; } = 1;
        public TGIS_BrushStyle Pattern { get; set; }
        public TGIS_BrushStyle OutlinePattern { get; set; }
        public TGIS_PenStyle OutlineStyle { get; set; }
        public bool ShowLegend { get; set; }
    }
    public class TGIS_ParamsArea : TGIS_ParamsFeature { }
    public class TGIS_ParamsLine : TGIS_ParamsFeature { public int Width { get; set; } = 1; }
    public class TGIS_ParamsMarker : TGIS_ParamsFeature
    {
        public int Size { get; set; } = 100;
        public int SmartSize { get; set; }
        public TGIS_MarkerStyle Style { get; set; }
    }
    public class TGIS_ParamsLabel
    {
        public string Field { get; set; } = "";
        public TGIS_LabelAlignment Alignment { get; set; }
    }
    public class TGIS_ParamsRender
    {
        public string Expression { get; set; } = "";
        public double MinVal { get; set; }
        public double MaxVal { get; set; }
        public int Zones { get; set; }
        public Color StartColor { get; set; }
        public Color EndColor { get; set; }
    }
    public class TGIS_ParamsPixel
    {
        public List<string> TransparentZones { get; } = new List<string>();
        public bool GridShadow { get; set; }
    }
    public class TGIS_ParamsSection
    {
        public string Legend { get; set; } = "";
        public string Query { get; set; } = "";
        public bool Visible { get; set; } = true;
    }
    public class TGIS_ParamsSectionVector : TGIS_ParamsSection
    {
        public TGIS_ParamsArea Area { get; private set; } = new TGIS_ParamsArea();
        public TGIS_ParamsLine Line { get; private set; } = new TGIS_ParamsLine();
        public TGIS_ParamsMarker Marker { get; private set; } = new TGIS_ParamsMarker();
        public TGIS_ParamsLabel Labels { get; private set; } = new TGIS_ParamsLabel();
        public TGIS_ParamsRender Render { get; private set; } = new TGIS_ParamsRender();
        public TGIS_ParamsSectionVector CreateCopy()
        {
            var c = (TGIS_ParamsSectionVector)MemberwiseClone();
            c.Area = (TGIS_ParamsArea)Area.MemberwiseCloneOf(); c.Line = (TGIS_ParamsLine)Line.MemberwiseCloneOf();
            c.Marker = (TGIS_ParamsMarker)Marker.MemberwiseCloneOf();
            c.Labels = new TGIS_ParamsLabel { Field = Labels.Field, Alignment = Labels.Alignment };
            c.Render = new TGIS_ParamsRender { Expression = Render.Expression, MinVal = Render.MinVal, MaxVal = Render.MaxVal, Zones = Render.Zones, StartColor = Render.StartColor, EndColor = Render.EndColor };
            return c;
        }
        public void Assign(TGIS_ParamsSectionVector src)
        {
            var c = src.CreateCopy();
            Area = c.Area; Line = c.Line; Marker = c.Marker; Labels = c.Labels; Render = c.Render; Legend = c.Legend; Query = c.Query; Visible = c.Visible;
        }
    }
    public class TGIS_ParamsSectionPixel : TGIS_ParamsSection
    {
        public TGIS_ParamsPixel Pixel { get; } = new TGIS_ParamsPixel();
    }
    internal static class ParamsCopy
    {
        internal static object MemberwiseCloneOf(this TGIS_ParamsFeature f)
        {
            var c = (TGIS_ParamsFeature)Activator.CreateInstance(f.GetType());
            foreach (var p in f.GetType().GetProperties()) if (p.CanWrite) p.SetValue(c, p.GetValue(f));
            return c;
        }
    }

    // The list of parameter sections of a vector layer; Params is the current (last added) section.
    public class TGIS_ParamsList
    {
        internal readonly List<TGIS_ParamsSectionVector> Sections = new List<TGIS_ParamsSectionVector> { new TGIS_ParamsSectionVector() };
        internal TGIS_ParamsSectionVector Current => Sections[Sections.Count - 1];
        public int Count => Sections.Count;
        public void Clear() { Sections.RemoveRange(1, Sections.Count - 1); Sections[0] = new TGIS_ParamsSectionVector(); }
        public void ClearAndSetDefaults() => Clear();
        public void Add() => Sections.Add(Current.CreateCopy());
        // Reads the "Feature.Property=value" lines of a style file (colours as $00BBGGRR) into the current section;
        // a line that names nothing known or holds an unreadable value is passed over.
        public void LoadFromIni(TGIS_Ini ini)
        {
            if (File.Exists(ini.Path)) Load(File.ReadAllLines(ini.Path));
        }
        // The same from lines; each "[TatukGIS Layer]" after the first begins a new section, and "Legend=", "Query=" and
        // "Visible=" set the section itself (the lines a project file keeps for a layer).
        internal void Load(IEnumerable<string> lines)
        {
            int headers = 0;
            foreach (var line in lines)
            {
                if (line == "[TatukGIS Layer]" && headers++ > 0) Add();
                int dot = line.IndexOf('.'), eq = line.IndexOf('=');
                if (eq < 0) continue;
                bool own = dot < 0 || dot > eq;
                var feature = own ? Current : typeof(TGIS_ParamsSectionVector).GetProperty(line.Substring(0, dot))?.GetValue(Current);
                var prop = feature?.GetType().GetProperty(own ? line.Substring(0, eq) : line.Substring(dot + 1, eq - dot - 1));
                if (prop == null || !prop.CanWrite) continue;
                string v = line.Substring(eq + 1).Trim();
                try
                {
                    prop.SetValue(feature, prop.PropertyType == typeof(Color) ? ColorTranslator.FromWin32(Convert.ToInt32(v.TrimStart('$'), 16))
                        : prop.PropertyType.IsEnum ? Enum.Parse(prop.PropertyType, v, true) : Convert.ChangeType(v, prop.PropertyType, CultureInfo.InvariantCulture));
                }
                catch (Exception) { }
            }
        }
        // Writes the current section's area, line, marker, label and render settings in the same form.
        public void SaveToIni(TGIS_Ini ini)
        {
            ini.Lines.Clear();
            ini.Lines.Add("[TatukGIS Layer]");
            ini.Lines.AddRange(StyleLines(Current));
        }
        internal static IEnumerable<string> StyleLines(TGIS_ParamsSectionVector current)
        {
            foreach (var section in typeof(TGIS_ParamsSectionVector).GetProperties())
            {
                if (!section.PropertyType.Name.StartsWith("TGIS_Params")) continue;
                var feature = section.GetValue(current);
                foreach (var p in feature.GetType().GetProperties())
                    if (p.CanWrite)
                        yield return section.Name + "." + p.Name + "=" + (p.GetValue(feature) is Color c ? "$" + ColorTranslator.ToWin32(c).ToString("X8") : Convert.ToString(p.GetValue(feature), CultureInfo.InvariantCulture));
            }
        }
        // The value zones of a grid, from lines "Pixel.AltitudeMapZoneN=low, high, colour[, legend]" (numbers as the program writes
        // them, in its culture; colour as a Win32 number); the grid is drawn in the colour of the first zone that holds a cell's value. Other lines are passed over.
        internal List<(double Low, double High, Color Color)> AltitudeMapZones = new List<(double Low, double High, Color Color)>();
        public void LoadFromStrings(TGIS_Strings lines)
        {
            var zones = new List<(double Low, double High, Color Color)>();
            foreach (var line in lines)
            {
                int eq = line.IndexOf('=');
                if (eq < 0 || !line.Substring(0, eq).Trim().StartsWith("Pixel.AltitudeMapZone", StringComparison.OrdinalIgnoreCase)) continue;
                var v = line.Substring(eq + 1).Split(new[] { ", " }, StringSplitOptions.None);
                if (v.Length >= 3 && double.TryParse(v[0], NumberStyles.Float, CultureInfo.CurrentCulture, out var low) && double.TryParse(v[1], NumberStyles.Float, CultureInfo.CurrentCulture, out var high) && long.TryParse(v[2].Trim(), out var colour))
                    zones.Add((low, high, ColorTranslator.FromWin32((int)colour)));
            }
            AltitudeMapZones = zones;
        }
    }

    // A layer's style file: the lines SaveToIni gives it are written by Save.
    public class TGIS_Ini
    {
        public string Path { get; }
        public TGIS_LayerAbstract Layer { get; }
        internal readonly List<string> Lines = new List<string>();
        public TGIS_Ini(TGIS_LayerAbstract layer, string path) { Layer = layer; Path = path; }
        public void Save() { File.WriteAllLines(Path, Lines); }
    }

    public class TGIS_FieldInfo
    {
        public string Name { get; internal set; }
        public string NewName { get; internal set; }
        public TGIS_FieldType FieldType { get; internal set; }
        public int Width { get; internal set; }
        public int Decimal { get; internal set; }
        public bool Deleted { get; internal set; }
    }

    public class TGIS_FieldInfoList : List<TGIS_FieldInfo>
    {
        public TGIS_FieldInfo Items(int i) => this[i];
    }

    public class TGIS_LayerAbstractList : List<TGIS_LayerAbstract>
    {
        public TGIS_LayerAbstract Items(int i) => this[i];
    }

    public class TGIS_HierarchyGroup
    {
        public string Name { get; }
        public List<TGIS_LayerAbstract> Layers { get; } = new List<TGIS_LayerAbstract>();
        public bool Collapsed { get; set; }
        public TGIS_HierarchyGroup(string name) { Name = name; }
        public void AddLayer(TGIS_LayerAbstract layer) { if (layer != null && !Layers.Contains(layer)) Layers.Add(layer); }
    }

    public class TGIS_HierarchyManager
    {
        readonly List<TGIS_HierarchyGroup> groups = new List<TGIS_HierarchyGroup>();
        public TGIS_HierarchyGroup Groups(string name) => groups.Find(g => string.Equals(g.Name, name, StringComparison.OrdinalIgnoreCase));
        public TGIS_HierarchyGroup CreateGroup(string name) { var g = Groups(name); if (g == null) { g = new TGIS_HierarchyGroup(name); groups.Add(g); } return g; }
        public void AddGroup(TGIS_HierarchyGroup g) { if (Groups(g.Name) == null) groups.Add(g); }
        public void ClearGroups() => groups.Clear();
    }

    public class TGIS_LayerEventArgs : EventArgs
    {
        public TGIS_LayerAbstract Layer { get; }
        public TGIS_LayerEventArgs(TGIS_LayerAbstract layer) { Layer = layer; }
    }
    public class TGIS_BusyEventArgs : EventArgs
    {
        public int Pos { get; set; }
        public int EndPos { get; set; }
    }
    public class TGIS_PaintEventArgs : EventArgs
    {
        public Graphics Graphics { get; }
        public TGIS_PaintEventArgs(Graphics g) { Graphics = g; }
    }
    public class TGIS_PrintPageEventArgs : EventArgs { }
    public delegate void TGIS_LayerEvent(object sender, TGIS_LayerEventArgs e);
    public delegate void TGIS_BusyEvent(object sender, TGIS_BusyEventArgs e);
    public delegate void TGIS_PaintEvent(object sender, TGIS_PaintEventArgs e);
    public delegate void TGIS_PrintPageEvent(object sender, TGIS_PrintPageEventArgs e);
}
