// Stand-in for the TatukGIS GIS library, written from the program's calls: the map viewer control (layers, extent, zoom, conversions, events, simple outline drawing) and plain legend/scale/arrow/print controls.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Drawing.Printing;
using System.IO;
using System.Linq;
using System.Windows.Forms;

namespace TatukGIS.NDK
{
    public interface TGIS_Viewer
    {
        TGIS_LayerAbstract Get(string name);
    }

    // The shape being digitised in the viewer.
    public class TGIS_Editor
    {
        public TGIS_Shape CurrentShape { get; set; }
        public bool ShowTracking { get; set; }
        public bool ShowPoints3D { get; set; }
        public TGIS_LayerVector SnapLayer { get; set; }
        public double SnapMargin { get; set; }
        public double MinMove { get; set; }
        public TGIS_EditorModeEx EditorMode { get; set; }
        // Vertex editing of the shape given to EditShape: a press near a vertex picks it, the drag moves it; each move can be undone.
        bool editing; int part, index = -1;
        readonly Stack<List<List<TGIS_Point3D>>> undo = new Stack<List<List<TGIS_Point3D>>>(), redo = new Stack<List<List<TGIS_Point3D>>>();
        List<List<TGIS_Point3D>> Snapshot() => CurrentShape.Parts.Select(p => p.Select(q => new TGIS_Point3D(q.X, q.Y, q.Z, q.M)).ToList()).ToList();
        void Restore(List<List<TGIS_Point3D>> parts) { CurrentShape.Parts.Clear(); CurrentShape.Parts.AddRange(parts); CurrentShape.Changed(); }
        public bool CanUndo => editing && undo.Count > 0;
        public bool CanRedo => editing && redo.Count > 0;
        public void Undo() { if (!CanUndo) return; redo.Push(Snapshot()); Restore(undo.Pop()); }
        public void Redo() { if (!CanRedo) return; undo.Push(Snapshot()); Restore(redo.Pop()); }
        internal bool PickVertex(TGIS_Point p, double precision)
        {
            index = -1;
            if (!editing || CurrentShape == null) return false;
            double best = precision;
            for (int k = 0; k < CurrentShape.Parts.Count; k++)
                for (int i = 0; i < CurrentShape.Parts[k].Count; i++)
                {
                    var q = CurrentShape.Parts[k][i]; double d = Math.Sqrt((q.X - p.X) * (q.X - p.X) + (q.Y - p.Y) * (q.Y - p.Y));
                    if (d <= best) { best = d; part = k; index = i; }
                }
            if (index < 0) return false;
            undo.Push(Snapshot()); redo.Clear();
            return true;
        }
        // A stored closing point moves with the first point of its ring.
        internal bool MoveVertex(TGIS_Point p)
        {
            if (index < 0 || CurrentShape == null) return false;
            var ring = CurrentShape.Parts[part]; var q = ring[index];
            bool closed = CurrentShape.ShapeType == TGIS_ShapeType.Polygon && ring.Count > 2 && ring[0].X == ring[ring.Count - 1].X && ring[0].Y == ring[ring.Count - 1].Y;
            if (closed && (index == 0 || index == ring.Count - 1)) { ring[0].X = ring[ring.Count - 1].X = p.X; ring[0].Y = ring[ring.Count - 1].Y = p.Y; }
            else { q.X = p.X; q.Y = p.Y; }
            CurrentShape.Changed();
            return true;
        }
        internal void DropVertex() => index = -1;
        internal bool Editing => editing && CurrentShape != null;
        public void CreateShape(TGIS_LayerVector layer, TGIS_Point p, TGIS_ShapeType type) => CreateShape(layer, new TGIS_Point3D(p.X, p.Y, 0, 0), type, layer.DefaultDimension);
        public void CreateShape(TGIS_LayerVector layer, TGIS_Point p, TGIS_ShapeType type, TGIS_DimensionType dim) => CreateShape(layer, new TGIS_Point3D(p.X, p.Y, 0, 0), type, dim);
        public void CreateShape(TGIS_LayerVector layer, TGIS_Point3D p, TGIS_ShapeType type) => CreateShape(layer, p, type, layer.DefaultDimension);
        public void CreateShape(TGIS_LayerVector layer, TGIS_Point3D p, TGIS_ShapeType type, TGIS_DimensionType dim)
        {
            EndEdit();
            CurrentShape = layer.CreateShape(type, dim);
            CurrentShape.AddPart();
            CurrentShape.AddPoint3D(p);
        }
        public void EditShape(TGIS_Shape shape, int part) { EndEdit(); CurrentShape = shape; editing = shape != null; }
        public void DeleteShape() { CurrentShape?.Delete(); CurrentShape = null; EndEdit(); }
        // Ends the vertex editing of EditShape; a shape being digitised (CreateShape) stays current.
        public void EndEdit() { if (editing) CurrentShape = null; editing = false; index = -1; undo.Clear(); redo.Clear(); }
    }

    // Attribute table of a vector layer as a DataSet (one table, one row per shape, GIS_UID first).
    public class TGIS_DataSet : DataSet
    {
        TGIS_LayerVector layer; readonly List<int> uids = new List<int>();
        public int CurrentRow { get; set; }
        public TGIS_Shape ActiveShape => layer != null && CurrentRow >= 0 && CurrentRow < uids.Count ? layer.GetShape(uids[CurrentRow]) : null;
        public void Open(TGIS_LayerVector source, TGIS_Extent extent)
        {
            Close();
            layer = source;
            var t = new DataTable(source.Name);
            t.Columns.Add("GIS_UID", typeof(int));
            var fields = source.FieldsList.Where(f => !f.Deleted).ToList();
            foreach (var f in fields)
                t.Columns.Add(f.NewName, f.FieldType == TGIS_FieldType.String ? typeof(string) : f.FieldType == TGIS_FieldType.Boolean ? typeof(bool) : f.FieldType == TGIS_FieldType.Date ? typeof(DateTime) : typeof(double));
            foreach (var s in source.Select(extent, "", null, "", true))
            {
                var row = t.NewRow(); row[0] = s.Uid;
                foreach (var f in fields) row[f.NewName] = s.GetField(f.NewName) ?? (object)DBNull.Value;
                t.Rows.Add(row); uids.Add(s.Uid);
            }
            t.AcceptChanges();
            Tables.Add(t);
        }
        // Edited rows are written back to their shapes.
        public void Close()
        {
            if (layer != null && Tables.Count > 0)
                foreach (DataRow row in Tables[0].Rows)
                {
                    if (row.RowState != DataRowState.Modified) continue;
                    var shape = layer.GetShape((int)row[0]);
                    if (shape == null) continue;
                    for (int c = 1; c < Tables[0].Columns.Count; c++) shape.SetField(Tables[0].Columns[c].ColumnName, row[c] is DBNull ? null : row[c]);
                }
            Tables.Clear(); uids.Clear(); layer = null; CurrentRow = 0;
        }
    }
}

namespace TatukGIS.NDK.WinForms
{
    using TatukGIS.NDK;

    public enum TGIS_ControlLegendMode { Layers, Groups }
    [Flags] public enum TGIS_ControlLegendOptions { None = 0 }

    public class TGIS_ViewerWnd : UserControl, TGIS_Viewer
    {
        double zoom = 1, cx, cy;
        TGIS_Extent? requested;
        public TGIS_ViewerWnd() { DoubleBuffered = true; }

        public TGIS_LayerAbstractList Items { get; } = new TGIS_LayerAbstractList();
        public TGIS_Editor Editor { get; } = new TGIS_Editor();
        public TGIS_HierarchyManager Hierarchy { get; } = new TGIS_HierarchyManager();
        public TGIS_CSCoordinateSystem CS { get; set; } = new TGIS_CSUnknownCoordinateSystem();
        public TGIS_ViewerMode Mode { get; set; }
        public bool IsEmpty => Items.Count == 0;
        public string BusyText { get; set; } = "";
        public string ProjectFile { get; private set; }

        // Designer-set display properties, held as set.
        public string Copyright { get; set; }
        public Cursor CursorForDrag { get; set; }
        public Cursor CursorForEdit { get; set; }
        public Cursor CursorForSelect { get; set; }
        public Cursor CursorForUserDefined { get; set; }
        public Cursor CursorForZoom { get; set; }
        public Cursor CursorForZoomEx { get; set; }
        public TGIS_Device Device { get; set; }
        public bool FullPaint { get; set; }
        public TGIS_MultiUser MultiUserMode { get; set; }
        public bool PrinterModeForceBitmap { get; set; }
        public int PrinterTileSize { get; set; }
        public string PrintTitle { get; set; }
        public string PrintSubtitle { get; set; }
        public string PrintFooter { get; set; }
        public Font PrintTitleFont { get; set; }
        public Font PrintSubtitleFont { get; set; }
        public Font PrintFooterFont { get; set; }
        public Color PrintTitleFontColor { get; set; }
        public Color PrintSubtitleFontColor { get; set; }
        public Color PrintFooterFontColor { get; set; }
        public double RotationAngle { get; set; }
        public TGIS_Point RotationPoint { get; set; }
        public Color SelectionColor { get; set; }
        public Bitmap SelectionPattern { get; set; }
        public double TemporaryScaleInternal { get; set; }
        public bool View3D { get; set; }
        public Point ViewportOffset { get; set; }
        public double ZoomEx { get; set; }
        public ScrollBars ScrollBars { get; set; }

        public new event TGIS_PaintEvent Paint;
        public event PaintEventHandler AfterPaint;
        public event TGIS_BusyEvent Busy;
        public event KeyEventHandler KeyUpEx;
        public event TGIS_PrintPageEvent PrintPage;

        // ---- layers ----
        public TGIS_LayerAbstract Get(string name) => Items.FirstOrDefault(l => string.Equals(l.Name, name, StringComparison.OrdinalIgnoreCase));
        public void Add(TGIS_LayerAbstract layer)
        {
            if (layer == null) return;
            if (string.IsNullOrEmpty(layer.Name)) layer.Name = Path.GetFileNameWithoutExtension(layer.Path ?? "");
            if (string.IsNullOrEmpty(layer.Name))
            {
                int n = 1;
                while (Get(layer.GetType().Name.Substring(9) + n) != null) n++;
                layer.Name = layer.GetType().Name.Substring(9) + n;
            }
            if (Get(layer.Name) != null) throw new ArgumentException("Layer already exists: " + layer.Name);
            bool first = Items.Count == 0;
            Items.Add(layer);
            if (first) { var e = layer.Extent; if (!e.IsEmpty) VisibleExtent = e; }
            Invalidate();
        }
        public void Delete(string name) { var l = Get(name); if (l != null) { Items.Remove(l); Invalidate(); } }
        public void Close() { Items.Clear(); Editor.CurrentShape = null; ProjectFile = null; Invalidate(); }

        public TGIS_Extent Extent
        {
            get { var e = TGIS_Extent.NoWorld(); foreach (var l in Items) e.Add(l.Extent); return e; }
        }
        public void RecalcExtent() { foreach (var l in Items) l.RecalcExtent(); }

        // ---- view ----
        int W => ClientSize.Width > 0 ? ClientSize.Width : 100;
        int H => ClientSize.Height > 0 ? ClientSize.Height : 100;
        public double Zoom { get => zoom; set { if (value > 0) { zoom = value; requested = null; Invalidate(); } } }
        public TGIS_Extent VisibleExtent
        {
            get
            {
                if (requested != null && (ClientSize.Width == 0 || ClientSize.Height == 0)) return requested.Value;
                return new TGIS_Extent(cx - W / 2.0 / zoom, cy - H / 2.0 / zoom, cx + W / 2.0 / zoom, cy + H / 2.0 / zoom);
            }
            set
            {
                if (value.IsEmpty) return;
                double w = Math.Max(value.XMax - value.XMin, 1e-9), h = Math.Max(value.YMax - value.YMin, 1e-9);
                // The extent of a single point keeps the zoom and only centres the view on it.
                if (value.XMax > value.XMin || value.YMax > value.YMin) zoom = Math.Min(W / w, H / h);
                cx = (value.XMin + value.XMax) / 2; cy = (value.YMin + value.YMax) / 2;
                requested = value.Copy();
                Invalidate();
            }
        }
        public TGIS_Point Center { get => new TGIS_Point(cx, cy); set { cx = value.X; cy = value.Y; Invalidate(); } }
        public TGIS_Point CenterPtg => Center;
        public void CenterViewport(TGIS_Point p) => Center = p;
        // Scale as map units per screen unit at 96 dpi (1:N gives 1/N).
        public double ScaleAsFloat { get => zoom * 0.0254 / 96; set { if (value > 0) Zoom = value * 96 / 0.0254; } }
        public string ScaleAsText
        {
            get => "1:" + Math.Round(1 / ScaleAsFloat).ToString(System.Globalization.CultureInfo.InvariantCulture);
            set { var p = (value ?? "").Split(':'); if (p.Length == 2 && double.TryParse(p[1], out var n) && n > 0) ScaleAsFloat = 1 / n; }
        }
        public TGIS_Point ScreenToMap(Point p) => new TGIS_Point(cx + (p.X - W / 2.0) / zoom, cy - (p.Y - H / 2.0) / zoom);
        public Point MapToScreen(TGIS_Point p) => new Point((int)Math.Round(W / 2.0 + (p.X - cx) * zoom), (int)Math.Round(H / 2.0 - (p.Y - cy) * zoom));

        public void InvalidateExtent(TGIS_Extent e) => Invalidate();
        public void InvalidateExtent(TGIS_Extent e, bool deep) => Invalidate();
        public new void Update() { Invalidate(); base.Update(); }
        // Called from a Paint handler it draws the map into that paint; elsewhere it asks for a repaint.
        public void Draw() { if (painting != null) RenderTo(painting.Graphics, VisibleExtent, ClientSize.Width, ClientSize.Height); else Invalidate(); }
        PaintEventArgs painting;
        public void Lock() { }
        public void Unlock() => Invalidate();
        public void HourglassPrepare() { }
        public void HourglassRelease() { }
        public bool HourglassShake() => false;

        // ---- files ----
        public void SaveAll() { foreach (var l in Items) l.SaveAll(); if (ProjectFile != null) SaveProjectAs(ProjectFile); }
        public void SaveData() { foreach (var l in Items) l.SaveData(); }
        public void SaveProject() { if (ProjectFile != null) SaveProjectAs(ProjectFile); }
        static readonly char[] Separators = { '\\', '/' };
        // The layer's path from the project file's folder: ..\ for each folder up, then the rest of the path as the program set it
        // (folders compared by name, '\' and '/' alike); a URL as it is.
        static string Relative(string dir, string file)
        {
            if (file.Contains("://")) return file;
            var a = dir.Split(Separators, StringSplitOptions.RemoveEmptyEntries);
            var b = System.Text.RegularExpressions.Regex.Matches(file, @"[^\\/]+").Cast<System.Text.RegularExpressions.Match>().ToList();
            int n = 0;
            while (n < a.Length && n < b.Count - 1 && a[n] == b[n].Value) n++;
            if (n == 0) return file;
            return string.Concat(Enumerable.Repeat("..\\", a.Length - n)) + file.Substring(b[n].Index);
        }
        // A stored path back in the form the program gave: the project file's folder as in the path given to Open, one folder
        // up for each ..\, then the rest as stored.
        static string Resolve(string projectFile, string stored)
        {
            if (stored.Contains("://") || Path.IsPathRooted(stored.Replace('\\', Path.DirectorySeparatorChar))) return stored;
            int cut = projectFile.LastIndexOfAny(Separators);
            while (cut > 0 && (stored.StartsWith("..\\") || stored.StartsWith("../"))) { cut = projectFile.LastIndexOfAny(Separators, cut - 1); stored = stored.Substring(3); }
            return projectFile.Substring(0, cut + 1) + stored;
        }
        // Project file: the map's EPSG code, then one line per file layer, kind|name|path (relative to the project file's folder).
        public void SaveProjectAs(string path)
        {
            var full = path.Replace('\\', Path.DirectorySeparatorChar);
            var dir = path.Substring(0, Math.Max(0, path.LastIndexOfAny(Separators)));
            var lines = new List<string> { "[TatukGIS]", "EPSG=" + (CS?.EPSG ?? 0) };
            foreach (var l in Items)
            {
                if (string.IsNullOrEmpty(l.Path)) continue;
                lines.Add(l.GetType().Name + "|" + l.Name + "|" + Relative(dir, l.Path));
            }
            File.WriteAllLines(full, lines);
            ProjectFile = path;
        }
        public void Open(string path)
        {
            Close();
            var full = path.Replace('\\', Path.DirectorySeparatorChar);
            foreach (var line in File.ReadAllLines(full))
            {
                if (line.StartsWith("EPSG=") && int.TryParse(line.Substring(5), out var epsg)) CS = epsg > 0 ? TGIS_CSFactory.ByEPSG(epsg) : new TGIS_CSUnknownCoordinateSystem();
                var p = line.Split('|');
                if (p.Length != 3) continue;
                var type = typeof(TGIS_LayerAbstract).Assembly.GetType("TatukGIS.NDK." + p[0]);
                if (type == null) continue;
                var l = (TGIS_LayerAbstract)Activator.CreateInstance(type);
                l.Name = p[1];
                l.Path = Resolve(path, p[2]);
                try { l.Open(); Add(l); } catch (Exception ex) when (ex is IOException || ex is ArgumentException || ex is FormatException) { }
            }
            ProjectFile = path;
        }

        // ---- drawing ----
        protected override void OnPaint(PaintEventArgs e)
        {
            painting = e;
            try
            {
                if (Paint != null) Paint(this, new TGIS_PaintEventArgs(e.Graphics));
                else RenderTo(e.Graphics, VisibleExtent, ClientSize.Width, ClientSize.Height);
                if (Editor.Editing) foreach (var part in Editor.CurrentShape.Parts) foreach (var q in part) { var v = MapToScreen(new TGIS_Point(q.X, q.Y)); e.Graphics.FillRectangle(Brushes.Blue, v.X - 3, v.Y - 3, 6, 6); }
            }
            finally { painting = null; }
        }
        // AfterPaint comes once the painted (double-buffered) map is on the screen, so what its handlers draw, also through CreateGraphics, stays on top.
        protected override void WndProc(ref Message m)
        {
            base.WndProc(ref m);
            if (m.Msg == 0x000F && AfterPaint != null) using (var g = CreateGraphics()) AfterPaint(this, new PaintEventArgs(g, ClientRectangle));
        }
        protected override void OnKeyUp(KeyEventArgs e) { base.OnKeyUp(e); KeyUpEx?.Invoke(this, e); }

        // Built-in navigation: the wheel zooms, Drag mode pans, a click in Zoom mode zooms in there.
        Point? dragFrom;
        protected override void OnMouseWheel(MouseEventArgs e) { base.OnMouseWheel(e); Zoom = e.Delta > 0 ? zoom * 1.25 : zoom / 1.25; }
        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            if (Mode == TGIS_ViewerMode.Drag) dragFrom = e.Location;
            else if (Mode == TGIS_ViewerMode.Edit && e.Button == MouseButtons.Left && Editor.PickVertex(ScreenToMap(e.Location), 5 / zoom)) return;
            else if (Mode == TGIS_ViewerMode.Zoom && e.Button == MouseButtons.Left) { Center = ScreenToMap(e.Location); Zoom = zoom * 2; }
        }
        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            if (e.Button == MouseButtons.Left && Editor.MoveVertex(ScreenToMap(e.Location))) { Invalidate(); return; }
            if (dragFrom == null || e.Button == MouseButtons.None) { dragFrom = null; return; }
            cx -= (e.X - dragFrom.Value.X) / zoom; cy += (e.Y - dragFrom.Value.Y) / zoom;
            dragFrom = e.Location; Invalidate();
        }
        protected override void OnMouseUp(MouseEventArgs e) { base.OnMouseUp(e); Editor.DropVertex(); }

        // Simple drawing: polygons filled with their area colour (when solid) and outlined, lines, points as small squares.
        internal void RenderTo(Graphics g, TGIS_Extent ext, int width, int height)
        {
            if (width <= 0 || height <= 0 || ext.IsEmpty) return;
            double sx = width / Math.Max(ext.XMax - ext.XMin, 1e-9), sy = height / Math.Max(ext.YMax - ext.YMin, 1e-9);
            Func<double, double, PointF> tr = (x, y) => new PointF((float)((x - ext.XMin) * sx), (float)((ext.YMax - y) * sy));
            foreach (var item in Items)
            {
                if (!item.Active) continue;
                if (item is TGIS_LayerPixel px)
                {
                    var e = px.Extent; var pic = px.Picture;
                    if (pic != null && !e.IsEmpty)
                    {
                        PointF a = tr(e.XMin, e.YMax), b = tr(e.XMax, e.YMin);
                        g.DrawImage(pic, new RectangleF(a.X, a.Y, b.X - a.X, b.Y - a.Y));
                    }
                    continue;
                }
                if (!(item is TGIS_LayerVector layer)) continue;
                foreach (var s in layer.Select(ext, "", null, "", true))
                {
                    var prm = layer.IgnoreShapeParams || s.OwnParams == null ? layer.Params : s.OwnParams;
                    foreach (var sec in layer.ParamsList.Sections)
                        if (!string.IsNullOrEmpty(sec.Query)) { try { if (SqlFilter.Compile(sec.Query)(s)) prm = sec; } catch (ArgumentException) { } }
                    using (var pen = new Pen(s.IsSelected ? Color.Red : prm.Area.OutlineColor))
                        for (int p = 0; p < s.GetNumParts; p++)
                        {
                            var pts = Enumerable.Range(0, s.GetPartSize(p)).Select(i => { var q = s.GetPoint(p, i); return tr(q.X, q.Y); }).ToArray();
                            if (pts.Length == 0) continue;
                            if (s.ShapeType == TGIS_ShapeType.Polygon && pts.Length > 2)
                            {
                                if (prm.Area.Pattern == TGIS_BrushStyle.Solid) using (var b = new SolidBrush(prm.Area.Color)) g.FillPolygon(b, pts);
                                if (prm.Area.OutlineStyle != TGIS_PenStyle.Clear || s.IsSelected) g.DrawPolygon(pen, pts);
                            }
                            else if (s.ShapeType == TGIS_ShapeType.Arc && pts.Length > 1) g.DrawLines(pen, pts);
                            else foreach (var q in pts) g.DrawRectangle(pen, q.X - 2, q.Y - 2, 4, 4);
                        }
                }
            }
        }

        public void ExportToImage(string file, TGIS_Extent extent, int width, int height, int compression, int subformat, int dpi)
        {
            if (width <= 0 && height <= 0) return;
            double w = extent.XMax - extent.XMin, h = extent.YMax - extent.YMin;
            if (height <= 0) height = Math.Max(1, (int)Math.Round(width * h / w));
            if (width <= 0) width = Math.Max(1, (int)Math.Round(height * w / h));
            using (var bmp = new Bitmap(width, height))
            {
                using (var g = Graphics.FromImage(bmp)) { g.Clear(BackColor); RenderTo(g, extent, width, height); }
                var f = file.Replace('\\', Path.DirectorySeparatorChar);
                var ext = Path.GetExtension(f).ToLowerInvariant();
                bmp.Save(f, ext == ".png" ? System.Drawing.Imaging.ImageFormat.Png : ext == ".jpg" ? System.Drawing.Imaging.ImageFormat.Jpeg : System.Drawing.Imaging.ImageFormat.Bmp);
            }
        }

        public void Print(PrintDocument document) { PrintPage?.Invoke(this, new TGIS_PrintPageEventArgs()); }
        public void PrintClipboard()
        {
            using (var bmp = new Bitmap(Math.Max(1, ClientSize.Width), Math.Max(1, ClientSize.Height)))
            {
                using (var g = Graphics.FromImage(bmp)) { g.Clear(BackColor); RenderTo(g, VisibleExtent, bmp.Width, bmp.Height); }
                Clipboard.SetImage(bmp);
            }
        }
    }

    // Legend: lists the viewer's layers; clicking one or setting GIS_Layer to a listed one selects it and raises LayerSelect.
    public class TGIS_ControlLegend : UserControl
    {
        readonly ListBox list = new ListBox { Dock = DockStyle.Fill, IntegralHeight = false };
        TGIS_LayerAbstract layer;
        public TGIS_ControlLegend()
        {
            Controls.Add(list);
            list.SelectedIndexChanged += (s, e) =>
            {
                if (filling || !(list.SelectedItem is Item it)) return;
                layer = it.Layer;
                LayerSelect?.Invoke(this, new TGIS_LayerEventArgs(layer));
            };
            list.KeyUp += (s, e) => KeyUpEx?.Invoke(this, e);
        }
        class Item { public TGIS_LayerAbstract Layer; public override string ToString() => string.IsNullOrEmpty(Layer.Caption) ? Layer.Name : Layer.Caption; }
        bool filling;
        public TGIS_ViewerWnd GIS_Viewer { get; set; }
        public TGIS_HierarchyGroup GIS_Group { get; set; }
        public TGIS_LayerAbstract GIS_Layer { get => layer; set { bool changed = layer != value; layer = value; Update(); if (changed && value != null && !value.HideFromLegend) LayerSelect?.Invoke(this, new TGIS_LayerEventArgs(value)); } }
        public TGIS_ControlLegendMode Mode { get; set; }
        public TGIS_ControlLegendOptions Options { get; set; }
        public TGIS_ControlLegendDialogOptions DialogOptions { get; set; }
        public Font FontTitle { get; set; }
        public Font FontSubtitle { get; set; }
        public Color FontTitleColor { get; set; }
        public Color FontSubtitleColor { get; set; }
        public Color ColorSelected { get; set; }
        public Color ColorSelectedFrame { get; set; }
        public bool FreeThread { get; set; }
        public bool ReverseOrder { get; set; }
        public int Spacing { get; set; }
        public event TGIS_LayerEvent LayerSelect;
        public event TGIS_LayerEvent LayerParamsChange;
        public event KeyEventHandler KeyUpEx;
        public new void Update()
        {
            filling = true;
            list.Items.Clear();
            if (GIS_Viewer != null)
                foreach (var l in Enumerable.Reverse(GIS_Viewer.Items))
                    if (!l.HideFromLegend) { int i = list.Items.Add(new Item { Layer = l }); if (l == layer) list.SelectedIndex = i; }
            filling = false;
            base.Update();
        }
        public void PrintClipboard() { }
    }

    public class TGIS_ControlLegendDialogOptions
    {
        public int VectorWizardUniqueLimit { get; set; }
        public int VectorWizardUniqueSearchLimit { get; set; }
    }

    public class TGIS_ControlScale : UserControl
    {
        public TGIS_ViewerWnd GIS_Viewer { get; set; }
        public TGIS_CSUnits Units { get; set; }
        public int UnitsEPSG { get; set; }
        public Color DividerColor1 { get; set; }
        public Color DividerColor2 { get; set; }
        public Color TextColor { get; set; }
        public bool Transparent { get; set; }
        public bool FreeThread { get; set; }
    }

    public class TGIS_ControlNorthArrow : UserControl
    {
        public TGIS_ViewerWnd GIS_Viewer { get; set; }
        public Color Color1 { get; set; }
        public Color Color2 { get; set; }
        public bool FreeThread { get; set; }
        public string Path { get; set; }
        public int Symbol { get; set; }
        public bool Transparent { get; set; }
    }

    public class TGIS_ControlPrintPreview : UserControl
    {
        public TGIS_ViewerWnd GIS_Viewer { get; set; }
        public void Preview(PrintDocument document) { }
    }

    public class TGIS_ControlPrintPreviewSimple : Component
    {
        public TGIS_ViewerWnd GIS_Viewer { get; set; }
        public string Text { get; set; }
        public int WindowLeft { get; set; }
        public int WindowTop { get; set; }
        public int WindowWidth { get; set; }
        public int WindowHeight { get; set; }
        public FormStartPosition WindowPosition { get; set; }
        public FormWindowState WindowState { get; set; }
        public void Preview() { }
    }

    // A setting per numbered template element (GIS_Legend(1) = ...).
    public class TGIS_TemplateItems<T>
    {
        readonly Dictionary<int, T> items = new Dictionary<int, T>();
        public T this[int index] { get => items.TryGetValue(index, out var v) ? v : default(T); set => items[index] = value; }
    }

    // Print template: holds the elements set for it; printing is done by the viewer stand-in.
    public class TGIS_TemplatePrint : IDisposable
    {
        public TGIS_ViewerWnd Viewer { get; }
        public TGIS_TemplatePrint(TGIS_ViewerWnd viewer) { Viewer = viewer; }
        public string TemplatePath { get; set; }
        public TGIS_TemplateItems<TGIS_Extent> GIS_ViewerExtent { get; } = new TGIS_TemplateItems<TGIS_Extent>();
        public TGIS_TemplateItems<double> GIS_ViewerScale { get; } = new TGIS_TemplateItems<double>();
        public TGIS_TemplateItems<TGIS_ControlLegend> GIS_Legend { get; } = new TGIS_TemplateItems<TGIS_ControlLegend>();
        public TGIS_TemplateItems<TGIS_ControlScale> GIS_Scale { get; } = new TGIS_TemplateItems<TGIS_ControlScale>();
        public void Dispose() { }
    }
}
