// Stand-in for the TatukGIS GIS library, written from the program's calls: topology operations handed on to NetTopologySuite.
using System.Collections;
using System.Linq;
using NetTopologySuite.Geometries;
using NetTopologySuite.Geometries.Utilities;
using NetTopologySuite.Operation.Buffer;
using NetTopologySuite.Operation.Polygonize;
using NetTopologySuite.Operation.Union;

namespace TatukGIS.NDK
{
    public class TGIS_Topology
    {
        /// <summary>
        /// Only stored: no operation in this stub reads it, whereas TatukGIS applies the tolerance
        /// in its topology operations.
        /// </summary>
        public double Tolerance { get; set; }

        public TGIS_Shape MakeBuffer(TGIS_Shape shape, double distance) => MakeBuffer(shape, distance, 8, true);
        public TGIS_Shape MakeBuffer(TGIS_Shape shape, double distance, int segments, bool rounded)
        {
            var g = shape?.ToGeometry();
            if (g == null) return null;
            var p = new BufferParameters(segments > 0 ? segments : 8) { EndCapStyle = rounded ? EndCapStyle.Round : EndCapStyle.Flat };
            return shape.FromResult(BufferOp.Buffer(g, distance, p), TGIS_ShapeType.Polygon);
        }

        public TGIS_Shape FixShape(TGIS_Shape shape) { bool fixedIt = false; return FixShapeEx(shape, false, ref fixedIt); }
        // Repairs an invalid geometry in place; fixedIt tells whether it was changed.
        public TGIS_Shape FixShapeEx(TGIS_Shape shape, bool simple, ref bool fixedIt)
        {
            fixedIt = false;
            var g = shape?.ToGeometry();
            if (g == null || g.IsValid) return shape;
            var r = GeometryFixer.Fix(g);
            shape.Parts.Clear();
            shape.FromGeometry(r);
            shape.Changed();
            fixedIt = true;
            return shape;
        }

        // Removes repeated points; the shape itself is returned.
        public TGIS_Shape ClearShape(TGIS_Shape shape, bool simple)
        {
            if (shape == null) return null;
            foreach (var part in shape.Parts)
                for (int i = part.Count - 1; i > 0; i--)
                    if (part[i].X == part[i - 1].X && part[i].Y == part[i - 1].Y) part.RemoveAt(i);
            shape.Changed();
            return shape;
        }

        // Pieces of shape cut by the line; an empty list when the line does not split it.
        public ArrayList SplitByArc(TGIS_Shape shape, TGIS_Shape arc) => SplitByArc(shape, arc, false);
        public ArrayList SplitByArc(TGIS_Shape shape, TGIS_Shape arc, bool fixShape)
        {
            var result = new ArrayList();
            var g = shape?.ToGeometry(); var line = arc?.ToGeometry();
            if (g == null || line == null || !g.Intersects(line)) return result;
            Geometry pieces;
            if (g is Polygon || g is MultiPolygon)
            {
                var poly = new Polygonizer();
                poly.Add(g.Boundary.Union(line));
                var cells = poly.GetPolygons().Where(c => g.Contains(c.InteriorPoint)).ToArray();
                pieces = Geo.Factory.CreateGeometryCollection(cells);
            }
            else
            {
                // Lines: noded with the cutting line; the pieces lying on the original line.
                var noded = g.Union(line);
                var parts = Enumerable.Range(0, noded.NumGeometries).Select(i => noded.GetGeometryN(i))
                    .Where(p => p is LineString ls && g.Distance(ls.GetPointN(0)) < 1e-7 && g.Distance(ls.GetPointN(ls.NumPoints - 1)) < 1e-7
                        && g.Distance(Geo.Factory.CreatePoint(new Coordinate((ls.GetCoordinateN(0).X + ls.GetCoordinateN(1).X) / 2, (ls.GetCoordinateN(0).Y + ls.GetCoordinateN(1).Y) / 2))) < 1e-7).ToArray();
                pieces = Geo.Factory.CreateGeometryCollection(parts);
            }
            if (pieces.NumGeometries < 2) return result;
            for (int i = 0; i < pieces.NumGeometries; i++) result.Add(shape.FromResult(pieces.GetGeometryN(i), shape.ShapeType));
            return result;
        }

        public TGIS_Shape UnionOnList(ArrayList shapes)
        {
            var list = shapes.Cast<TGIS_Shape>().Where(s => s != null).ToList();
            if (list.Count == 0) return null;
            var u = CascadedPolygonUnion.Union(list.Select(s => s.ToGeometry()).Where(x => x != null).ToList());
            return list[0].FromResult(u, list[0].ShapeType);
        }
    }
}
