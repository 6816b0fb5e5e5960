// Stand-in for the TatukGIS GIS library, written from the program's calls: GML and OSM files read into vector layers
// (GML geometries by NetTopologySuite's GML reader).
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using NetTopologySuite.Geometries;
using NetTopologySuite.IO.GML2;

namespace TatukGIS.NDK
{
    // GML (also CityGML): a shape for each geometry of a feature, and for each surface of a solid or composite surface;
    // it carries as fields the text elements of the features around it (a building's measuredHeight).
    public class TGIS_LayerGML : TGIS_LayerVector
    {
        static readonly HashSet<string> read = new HashSet<string> { "Point", "LineString", "Polygon", "MultiPoint", "MultiLineString", "MultiCurve", "MultiPolygon", "MultiSurface", "MultiGeometry" };
        static bool IsGml(XElement e) => e.Name.NamespaceName.StartsWith("http://www.opengis.net/gml");

        public override void Open()
        {
            var doc = ReadFile();
            // A posList without its own srsDimension takes the one of the element around it.
            foreach (var p in doc.Descendants().Where(e => IsGml(e) && e.Name.LocalName == "posList" && e.Attribute("srsDimension") == null))
            {
                var d = p.Ancestors().Select(a => a.Attribute("srsDimension")).FirstOrDefault(a => a != null);
                if (d != null) p.SetAttributeValue("srsDimension", d.Value);
            }
            var reader = new GMLReader(Geo.Factory);
            Fill(Geometries(doc.Root).Select(g => (reader.Read(g.ToString()), Attributes(g))));
        }

        static IEnumerable<XElement> Geometries(XElement e)
        {
            foreach (var c in e.Elements())
                if (IsGml(c) && read.Contains(c.Name.LocalName)) yield return c;
                else foreach (var g in Geometries(c)) yield return g;
        }

        // The elements holding only text beside the geometry and around it, the nearest first.
        static Dictionary<string, string> Attributes(XElement geometry)
        {
            var values = new Dictionary<string, string>();
            foreach (var feature in geometry.Ancestors().Where(a => !IsGml(a)))
                foreach (var c in feature.Elements().Where(c => !IsGml(c) && !c.HasElements && c.Value.Trim().Length > 0))
                    if (!values.ContainsKey(c.Name.LocalName)) values[c.Name.LocalName] = c.Value.Trim();
            return values;
        }
    }

    // OpenStreetMap XML in longitude and latitude (EPSG:4326): a node with tags is a point, a way a line, a closed way an
    // area unless its tags make it a line (highway, barrier, railway, waterway without area=yes, or area=no); tags are fields.
    public class TGIS_LayerOSM : TGIS_LayerVector
    {
        public override void Open()
        {
            var doc = ReadFile();
            var f = Geo.Factory;
            var nodes = new Dictionary<string, Coordinate>();
            foreach (var n in doc.Root.Elements("node"))
                nodes[(string)n.Attribute("id")] = new Coordinate(double.Parse((string)n.Attribute("lon"), CultureInfo.InvariantCulture), double.Parse((string)n.Attribute("lat"), CultureInfo.InvariantCulture));
            var shapes = new List<(Geometry, Dictionary<string, string>)>();
            foreach (var e in doc.Root.Elements().Where(x => x.Name == "node" || x.Name == "way"))
            {
                var tags = e.Elements("tag").GroupBy(t => (string)t.Attribute("k")).ToDictionary(t => t.Key, t => (string)t.First().Attribute("v"));
                if (e.Name == "node")
                {
                    if (tags.Count > 0) shapes.Add((f.CreatePoint(nodes[(string)e.Attribute("id")]), tags));
                    continue;
                }
                var refs = e.Elements("nd").Select(n => (string)n.Attribute("ref")).Where(nodes.ContainsKey).ToList();
                if (refs.Count < 2) continue;
                var pts = refs.Select(r => nodes[r].Copy()).ToArray();
                tags.TryGetValue("area", out var area);
                bool line = area == "no" || area != "yes" && new[] { "highway", "barrier", "railway", "waterway" }.Any(tags.ContainsKey);
                shapes.Add((refs.Count >= 4 && refs[0] == refs[refs.Count - 1] && !line ? (Geometry)f.CreatePolygon(pts) : f.CreateLineString(pts), tags));
            }
            Fill(shapes);
            CS = TGIS_CSFactory.ByEPSG(4326);
        }
    }

    public partial class TGIS_LayerVector
    {
        internal XDocument ReadFile()
        {
            if (string.IsNullOrEmpty(Name)) Name = System.IO.Path.GetFileNameWithoutExtension(FullPath);
            if (!File.Exists(FullPath)) throw new FileNotFoundException("File not found: " + Path, Path);
            Unread = false;
            return XDocument.Load(FullPath);
        }

        // The layer made anew of the geometries read and their values; a field is a number when all its values are.
        internal void Fill(IEnumerable<(Geometry Geometry, Dictionary<string, string> Values)> items)
        {
            Clear();
            var list = items.Where(i => i.Geometry != null && !i.Geometry.IsEmpty).ToList();
            foreach (var name in list.SelectMany(i => i.Values.Keys).Distinct())
            {
                var values = list.Where(i => i.Values.ContainsKey(name)).Select(i => i.Values[name]).ToList();
                bool number = values.All(v => double.TryParse(v, NumberStyles.Float, CultureInfo.InvariantCulture, out _));
                AddField(name, number ? TGIS_FieldType.Float : TGIS_FieldType.String, values.Max(v => v.Length), number ? 6 : 0);
            }
            bool z = list.Any(i => i.Geometry.Coordinates.Any(c => !double.IsNaN(c.Z)));
            DefaultDimension = z ? TGIS_DimensionType.XYZ : TGIS_DimensionType.XY;
            foreach (var (geometry, values) in list)
            {
                var s = CreateShape(TGIS_Shape.TypeOf(geometry, TGIS_ShapeType.Unknown), DefaultDimension);
                s.FromGeometry(geometry);
                foreach (var v in values) s.Values[v.Key] = FieldsList[FindField(v.Key)].FieldType == TGIS_FieldType.Float ? (object)double.Parse(v.Value, CultureInfo.InvariantCulture) : v.Value;
            }
            RecalcExtent();
            MustSave = false;
        }
    }
}
