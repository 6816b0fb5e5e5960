// Stand-in for the TatukGIS GIS library, written from the program's calls: the map viewer control (layers, extent, zoom, conversions, events, simple outline drawing), plain legend/scale/arrow controls and the printed page (print template, preview, print).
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
            q.X = p.X; q.Y = p.Y;
            if (closed && (index == 0 || index == ring.Count - 1)) { ring[0] = ring[ring.Count - 1] = q; }
            else ring[index] = q;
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
        /// <summary>
        /// In this stub the coordinate system is only stored, written to and read from the project
        /// file. RenderTo draws every layer in its own coordinates, without the on-the-fly
        /// reprojection TatukGIS does to the viewer's system.
        /// </summary>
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
            if (layer.Unread) layer.Open();
            if (string.IsNullOrEmpty(layer.Name)) layer.Name = Path.GetFileNameWithoutExtension(layer.Path ?? "");
            if (string.IsNullOrEmpty(layer.Name))
            {
                int n = 1;
                while (Get(layer.GetType().Name.Substring(9) + n) != null) n++;
                layer.Name = layer.GetType().Name.Substring(9) + n;
            }
            if (Get(layer.Name) != null) throw new ArgumentException("Layer already exists: " + layer.Name);
            bool first = Items.Count == 0;
            Items.Add(layer); layer.Viewer = this;
            if (first) { var e = layer.Extent; if (!e.IsEmpty) VisibleExtent = e; }
            Invalidate();
            LayersChanged?.Invoke(this, EventArgs.Empty);
        }
        public void Delete(string name) { var l = Get(name); if (l != null) { Items.Remove(l); Invalidate(); LayersChanged?.Invoke(this, EventArgs.Empty); } }
        public void Close() { Items.Clear(); Editor.CurrentShape = null; ProjectFile = null; CS = new TGIS_CSUnknownCoordinateSystem(); Invalidate(); LayersChanged?.Invoke(this, EventArgs.Empty); }
        // Raised after each add, delete and close (so also on open): the legends of this viewer list its layers anew.
        internal event EventHandler LayersChanged;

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

        /// <summary>
        /// In this stub both overloads ignore the extent (and the deep flag) and repaint the whole
        /// control, unlike TatukGIS, where only the given extent is invalidated.
        /// </summary>
        public void InvalidateExtent(TGIS_Extent e) => Invalidate();
        public void InvalidateExtent(TGIS_Extent e, bool deep) => Invalidate();
        public new void Update() { Invalidate(); base.Update(); }
        // Called from a Paint handler it draws the map into that paint; elsewhere it asks for a repaint.
        public void Draw() { if (painting != null) RenderTo(painting.Graphics, VisibleExtent, ClientSize.Width, ClientSize.Height); else Invalidate(); }
        PaintEventArgs painting;
        /// <summary>
        /// Lock does nothing in this stub, so every change between Lock and Unlock still repaints
        /// at once; in TatukGIS, Lock holds back redrawing until the matching Unlock, which here
        /// only asks for one repaint.
        /// </summary>
        public void Lock() { }
        public void Unlock() => Invalidate();
        /// <summary>
        /// The hourglass calls do nothing in this stub. HourglassShake always returns false, so a
        /// loop that checks it is never told to stop.
        /// </summary>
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
        // Project file: the map's EPSG code, then one line per file layer, kind|name|path (relative to the project file's folder),
        // followed by the layer's parameters: per section "[TatukGIS Layer]", its own settings and its style lines, then a
        // grid's value zones, in the forms LoadFromIni and LoadFromStrings read.
        public void SaveProjectAs(string path)
        {
            var full = path.Replace('\\', Path.DirectorySeparatorChar);
            var dir = path.Substring(0, Math.Max(0, path.LastIndexOfAny(Separators)));
            var lines = new List<string> { "[TatukGIS]", "EPSG=" + (CS?.EPSG ?? 0) };
            foreach (var l in Items)
            {
                if (string.IsNullOrEmpty(l.Path)) continue;
                lines.Add(l.GetType().Name + "|" + l.Name + "|" + Relative(dir, l.Path));
                foreach (var sec in l.ParamsList.Sections)
                {
                    lines.Add("[TatukGIS Layer]");
                    lines.AddRange(typeof(TGIS_ParamsSection).GetProperties().Select(p => p.Name + "=" + p.GetValue(sec)));
                    lines.AddRange(TGIS_ParamsList.StyleLines(sec));
                }
                lines.AddRange(l.ParamsList.AltitudeMapZones.Select((z, i) => "Pixel.AltitudeMapZone" + (i + 1) + "=" + z.Low + ", " + z.High + ", " + ColorTranslator.ToWin32(z.Color)));
            }
            File.WriteAllLines(full, lines);
            ProjectFile = path;
        }
        /// <summary>
        /// The project file read here is the stub's own line format written by SaveProjectAs, not a
        /// TatukGIS project file. Files of that format load no layers, though any EPSG= line still
        /// sets CS. A layer that fails to open with an IO, argument or format error is left out
        /// silently, but its parameter lines are still read into it.
        /// </summary>
        public void Open(string path)
        {
            Close();
            var full = path.Replace('\\', Path.DirectorySeparatorChar);
            var layers = new List<(TGIS_LayerAbstract Layer, TGIS_Strings Lines)>();
            foreach (var line in File.ReadAllLines(full))
            {
                if (line.StartsWith("EPSG=") && int.TryParse(line.Substring(5), out var epsg)) CS = epsg > 0 ? TGIS_CSFactory.ByEPSG(epsg) : new TGIS_CSUnknownCoordinateSystem();
                var p = line.Split('|');
                if (p.Length != 3) { if (layers.Count > 0) layers[layers.Count - 1].Lines.Add(line); continue; }
                var type = typeof(TGIS_LayerAbstract).Assembly.GetType("TatukGIS.NDK." + p[0]);
                if (type == null) continue;
                var l = (TGIS_LayerAbstract)Activator.CreateInstance(type);
                l.Name = p[1];
                l.Path = Resolve(path, p[2]);
                layers.Add((l, new TGIS_Strings()));
                try { l.Open(); Add(l); } catch (Exception ex) when (ex is IOException || ex is ArgumentException || ex is FormatException) { }
            }
            foreach (var (l, lines) in layers) { l.ParamsList.Load(lines); l.ParamsList.LoadFromStrings(lines); }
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
                if (zoomFrom != null) using (var pen = new Pen(Color.Black) { DashStyle = System.Drawing.Drawing2D.DashStyle.Dash }) e.Graphics.DrawRectangle(pen, Math.Min(zoomFrom.Value.X, zoomTo.X), Math.Min(zoomFrom.Value.Y, zoomTo.Y), Math.Abs(zoomTo.X - zoomFrom.Value.X), Math.Abs(zoomTo.Y - zoomFrom.Value.Y));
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
        // The arrow keys are the map's own (its handlers pan on them), not a move to the next control.
        protected override bool IsInputKey(Keys keyData) => (keyData & Keys.KeyCode) is Keys.Left or Keys.Right or Keys.Up or Keys.Down || base.IsInputKey(keyData);

        // Built-in navigation: the wheel zooms about the cursor in every mode; Drag mode pans; in Zoom mode a drag zooms to
        // the dragged rectangle and a click zooms in there (the right button out).
        Point? dragFrom, zoomFrom; Point zoomTo;
        protected override void OnMouseWheel(MouseEventArgs e) { base.OnMouseWheel(e); ZoomAt(e.Location, e.Delta > 0 ? 1.25 : 1 / 1.25); }
        void ZoomAt(Point p, double factor)
        {
            var m = ScreenToMap(p);
            zoom *= factor; cx = m.X - (p.X - W / 2.0) / zoom; cy = m.Y + (p.Y - H / 2.0) / zoom;
            requested = null; Invalidate();
        }
        protected override void OnMouseDown(MouseEventArgs e)
        {
            Focus(); // a clicked map takes the keys (KeyUpEx) and the wheel
            base.OnMouseDown(e);
            if (Mode == TGIS_ViewerMode.Drag) dragFrom = e.Location;
            else if (Mode == TGIS_ViewerMode.Edit && e.Button == MouseButtons.Left && Editor.PickVertex(ScreenToMap(e.Location), 5 / zoom)) return;
            else if (Mode == TGIS_ViewerMode.Zoom && e.Button == MouseButtons.Left) zoomFrom = zoomTo = e.Location;
            else if (Mode == TGIS_ViewerMode.Zoom && e.Button == MouseButtons.Right) { Center = ScreenToMap(e.Location); Zoom = zoom / 2; }
        }
        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            if (e.Button == MouseButtons.Left && Editor.MoveVertex(ScreenToMap(e.Location))) { Invalidate(); return; }
            if (zoomFrom != null) { if (e.Button == MouseButtons.Left) zoomTo = e.Location; else zoomFrom = null; Invalidate(); }
            if (dragFrom == null || e.Button == MouseButtons.None) { dragFrom = null; return; }
            cx -= (e.X - dragFrom.Value.X) / zoom; cy += (e.Y - dragFrom.Value.Y) / zoom;
            dragFrom = e.Location; Invalidate();
        }
        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            Editor.DropVertex();
            if (zoomFrom == null || e.Button != MouseButtons.Left) return;
            Point a = zoomFrom.Value; zoomFrom = null;
            if (Math.Abs(e.X - a.X) > 3 && Math.Abs(e.Y - a.Y) > 3)
            {
                TGIS_Point p = ScreenToMap(a), q = ScreenToMap(e.Location);
                VisibleExtent = new TGIS_Extent(Math.Min(p.X, q.X), Math.Min(p.Y, q.Y), Math.Max(p.X, q.X), Math.Max(p.Y, q.Y));
            }
            else if (Mode == TGIS_ViewerMode.Zoom) { Center = ScreenToMap(e.Location); Zoom = zoom * 2; }
            Invalidate();
        }
        // On Mono the wheel goes to the focused control; turned with the cursor over the map (in the map's window) it zooms the map, as where it goes to the window under the cursor.
        sealed class WheelOverMap : IMessageFilter
        {
            readonly TGIS_ViewerWnd viewer;
            public WheelOverMap(TGIS_ViewerWnd v) { viewer = v; }
            public bool PreFilterMessage(ref Message m)
            {
                if (m.Msg != 0x020A || m.HWnd == viewer.Handle || !viewer.Visible || Control.FromHandle(m.HWnd)?.FindForm() != viewer.FindForm()) return false;
                var p = viewer.PointToClient(MousePosition);
                if (!viewer.ClientRectangle.Contains(p)) return false;
                viewer.OnMouseWheel(new MouseEventArgs(MouseButtons.None, 0, p.X, p.Y, (short)((long)m.WParam >> 16)));
                return true;
            }
        }
        WheelOverMap wheel;
        protected override void OnHandleCreated(EventArgs e) { base.OnHandleCreated(e); if (wheel == null) Application.AddMessageFilter(wheel = new WheelOverMap(this)); }
        protected override void Dispose(bool disposing) { if (wheel != null) { Application.RemoveMessageFilter(wheel); wheel = null; } base.Dispose(disposing); }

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

        /// <summary>
        /// In this stub the compression, subformat and dpi arguments are ignored. The file type is
        /// chosen only from the extension: .png gives PNG, .jpg gives JPEG, and any other extension
        /// gives a BMP whatever the name says, so .tif or .jpeg files are not in the format
        /// TatukGIS would write.
        /// </summary>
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

        // Prints the page that the preview shows: the template's elements, the map fitted into its rectangle.
        public void Print(PrintDocument document)
        {
            var page = new PrintLayout(this);
            PrintPageEventHandler draw = (s, e) => { page.Draw(e.Graphics, e.MarginBounds); PrintPage?.Invoke(this, new TGIS_PrintPageEventArgs()); };
            document.PrintPage += draw;
            try { document.Print(); } finally { document.PrintPage -= draw; }
        }
        // The print template last made for this viewer, until it is disposed.
        internal TGIS_TemplatePrint Template;
        // The clipboard keeps the bitmap itself (it reads it when the picture is asked for), so it is not disposed here.
        public void PrintClipboard()
        {
            var bmp = new Bitmap(Math.Max(1, ClientSize.Width), Math.Max(1, ClientSize.Height));
            using (var g = Graphics.FromImage(bmp)) { g.Clear(BackColor); RenderTo(g, VisibleExtent, bmp.Width, bmp.Height); }
            Clipboard.SetImage(bmp);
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
        class Item { public TGIS_LayerAbstract Layer; public override string ToString() => Layer.Caption; }
        bool filling;
        TGIS_ViewerWnd viewer;
        // The legend follows its viewer's layers; a chosen layer that the viewer no longer holds is let go.
        public TGIS_ViewerWnd GIS_Viewer
        {
            get => viewer;
            set { if (viewer != null) viewer.LayersChanged -= ViewerLayersChanged; viewer = value; if (value != null) value.LayersChanged += ViewerLayersChanged; Update(); }
        }
        void ViewerLayersChanged(object sender, EventArgs e) { if (layer != null && !viewer.Items.Contains(layer)) layer = null; Update(); }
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
        /// <summary>
        /// Unlike the TatukGIS legend, which draws layer symbology and can show groups, this stub
        /// lists plain layer captions, topmost layer first. Mode, Options, GIS_Group, ReverseOrder
        /// and the font and colour settings have no effect on it. LayerParamsChange is never
        /// raised.
        /// </summary>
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
        // Copies the listed layer names as a picture to the clipboard (the bitmap stays alive: the clipboard hands it out later).
        public void PrintClipboard()
        {
            var names = list.Items.Cast<object>().Select(i => i.ToString()).ToList();
            int line = Font.Height + 2, width = names.Select(n => TextRenderer.MeasureText(n, Font).Width).DefaultIfEmpty(0).Max() + 8;
            var bmp = new Bitmap(Math.Max(1, width), Math.Max(1, names.Count * line + 4));
            using (var g = Graphics.FromImage(bmp))
            {
                g.Clear(Color.White);
                for (int i = 0; i < names.Count; i++) g.DrawString(names[i], Font, Brushes.Black, 4, 2 + i * line);
            }
            Clipboard.SetImage(bmp);
        }
    }

    public class TGIS_ControlLegendDialogOptions
    {
        public int VectorWizardUniqueLimit { get; set; }
        public int VectorWizardUniqueSearchLimit { get; set; }
    }

    /// <summary>
    /// This scale control only holds its settings and paints nothing, unlike the TatukGIS one,
    /// which draws a scale bar over the map. Only PrintLayout reads DividerColor1, DividerColor2,
    /// TextColor and Font when it prints a SCALE element.
    /// </summary>
    public class TGIS_ControlScale : UserControl
    {
        // Scale and north arrow lie on the map and take no focus: Mono hands the focus of a clicked map to its first selectable child, and the keys would go there.
        public TGIS_ControlScale() { SetStyle(ControlStyles.Selectable, false); }
        public TGIS_ViewerWnd GIS_Viewer { get; set; }
        public TGIS_CSUnits Units { get; set; }
        public int UnitsEPSG { get; set; }
        public Color DividerColor1 { get; set; }
        public Color DividerColor2 { get; set; }
        public Color TextColor { get; set; }
        public bool Transparent { get; set; }
        public bool FreeThread { get; set; }
    }

    /// <summary>
    /// This north arrow only holds its settings and paints nothing, unlike the TatukGIS control,
    /// which draws the arrow symbol on the map.
    /// </summary>
    public class TGIS_ControlNorthArrow : UserControl
    {
        public TGIS_ControlNorthArrow() { SetStyle(ControlStyles.Selectable, false); }
        public TGIS_ViewerWnd GIS_Viewer { get; set; }
        public Color Color1 { get; set; }
        public Color Color2 { get; set; }
        public bool FreeThread { get; set; }
        public string Path { get; set; }
        public int Symbol { get; set; }
        public bool Transparent { get; set; }
    }

    // Shows the sheet of the document's paper (A4 with 1 inch margins where no printer is installed) as the viewer prints it.
    public class TGIS_ControlPrintPreview : UserControl
    {
        PrintLayout page; Rectangle paper, margins;
        public TGIS_ControlPrintPreview() { DoubleBuffered = true; }
        public TGIS_ViewerWnd GIS_Viewer { get; set; }
        public void Preview(PrintDocument document)
        {
            if (GIS_Viewer == null) return;
            page = new PrintLayout(GIS_Viewer);
            try { var ps = document.DefaultPageSettings; paper = ps.Bounds; margins = new Rectangle(ps.Margins.Left, ps.Margins.Top, paper.Width - ps.Margins.Left - ps.Margins.Right, paper.Height - ps.Margins.Top - ps.Margins.Bottom); }
            catch (InvalidPrinterException) { paper = new Rectangle(0, 0, 827, 1169); margins = new Rectangle(100, 100, 627, 969); }
            Invalidate();
        }
        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            if (page == null || paper.Width <= 0 || paper.Height <= 0) return;
            float k = Math.Min((ClientSize.Width - 20f) / paper.Width, (ClientSize.Height - 20f) / paper.Height);
            if (k <= 0) return;
            var state = e.Graphics.Save();
            e.Graphics.TranslateTransform((ClientSize.Width - paper.Width * k) / 2, (ClientSize.Height - paper.Height * k) / 2);
            e.Graphics.ScaleTransform(k, k);
            e.Graphics.FillRectangle(Brushes.White, 0, 0, paper.Width, paper.Height);
            e.Graphics.SetClip(new Rectangle(0, 0, paper.Width, paper.Height));
            page.Draw(e.Graphics, margins);
            e.Graphics.Restore(state);
        }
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
        // A window with the sheet of the viewer's page and a button that prints it.
        public void Preview()
        {
            if (GIS_Viewer == null) return;
            var document = new PrintDocument();
            var sheet = new TGIS_ControlPrintPreview { GIS_Viewer = GIS_Viewer, Dock = DockStyle.Fill, BackColor = Color.Gray };
            var print = new Button { Text = "Print", Dock = DockStyle.Top };
            print.Click += (s, e) => { try { GIS_Viewer.Print(document); } catch (InvalidPrinterException ex) { MessageBox.Show(ex.Message); } };
            using (var window = new Form { Text = Text, StartPosition = WindowPosition, WindowState = WindowState, Bounds = new Rectangle(WindowLeft, WindowTop, WindowWidth > 0 ? WindowWidth : 640, WindowHeight > 0 ? WindowHeight : 480) })
            {
                window.Controls.Add(sheet); window.Controls.Add(print);
                sheet.Preview(document);
                window.ShowDialog();
            }
        }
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
        public TGIS_TemplatePrint(TGIS_ViewerWnd viewer) { Viewer = viewer; if (viewer != null) viewer.Template = this; }
        public string TemplatePath { get; set; }
        public TGIS_TemplateItems<TGIS_Extent> GIS_ViewerExtent { get; } = new TGIS_TemplateItems<TGIS_Extent>();
        public TGIS_TemplateItems<double> GIS_ViewerScale { get; } = new TGIS_TemplateItems<double>();
        public TGIS_TemplateItems<TGIS_ControlLegend> GIS_Legend { get; } = new TGIS_TemplateItems<TGIS_ControlLegend>();
        public TGIS_TemplateItems<TGIS_ControlScale> GIS_Scale { get; } = new TGIS_TemplateItems<TGIS_ControlScale>();
        public void Dispose() { if (Viewer != null && Viewer.Template == this) Viewer.Template = null; }
    }

    // One printed page, in hundredths of an inch. A template file (lines like "MAP1= *0.85cm, *1.05cm, *-6.51cm, *-0.80cm":
    // positions in cm from the left/top margin, negative ones from the right/bottom margin) places boxes, frames, texts,
    // graphics, the map, the legend and a scale bar; without one the map fills the margins. The map is the template's
    // extent (else the visible one) at the template's scale if one is set, drawn as on screen, fitted into its rectangle.
    internal sealed class PrintLayout
    {
        readonly TGIS_ViewerWnd viewer;
        readonly List<string> lines = new List<string>();
        readonly string folder;
        readonly TGIS_Extent extent;
        readonly double scale;
        readonly TGIS_ControlLegend legend;
        readonly TGIS_ControlScale scaleBar;
        static readonly System.Text.RegularExpressions.Regex element = new System.Text.RegularExpressions.Regex(@"^([A-Za-z]+)\d*=\s*\*(-?\d+(?:[.,]\d+)?)cm,\s*\*(-?\d+(?:[.,]\d+)?)cm,\s*\*(-?\d+(?:[.,]\d+)?)cm,\s*\*(-?\d+(?:[.,]\d+)?)cm,?(.*)$");
        static readonly System.Text.RegularExpressions.Regex text = new System.Text.RegularExpressions.Regex(@"^(\w+),(\d+):(\d+):(\d+),([^,]*),(\d+(?:,\d+)?|\d+(?:\.\d+)?),([^,]*),([^,]*),""(.*)""$");
        static readonly System.Text.RegularExpressions.Regex colourWidth = new System.Text.RegularExpressions.Regex(@"^(\d+):(\d+):(\d+)(?:,(\d+(?:[.,]\d+)?)mm)?");

        internal PrintLayout(TGIS_ViewerWnd v)
        {
            viewer = v;
            var t = v.Template;
            var e = t != null ? t.GIS_ViewerExtent[1] : default(TGIS_Extent);
            extent = e.XMax > e.XMin && e.YMax > e.YMin ? e : v.VisibleExtent;
            scale = t != null && t.GIS_ViewerScale[1] > 0 && !double.IsInfinity(t.GIS_ViewerScale[1]) ? t.GIS_ViewerScale[1] : 0;
            legend = t?.GIS_Legend[1]; scaleBar = t?.GIS_Scale[1];
            var path = t?.TemplatePath?.Replace('\\', Path.DirectorySeparatorChar);
            if (path != null && File.Exists(path)) { lines.AddRange(File.ReadAllLines(path)); folder = Path.GetDirectoryName(path); }
        }

        static float Number(string s) => float.Parse(s.Replace(',', '.'), System.Globalization.CultureInfo.InvariantCulture);
        static Color Rgb(System.Text.RegularExpressions.Match m, int i) => Color.FromArgb(int.Parse(m.Groups[i].Value) & 255, int.Parse(m.Groups[i + 1].Value) & 255, int.Parse(m.Groups[i + 2].Value) & 255);
        static Font OnPage(Font f, float points, FontStyle style) => new Font(f?.FontFamily ?? FontFamily.GenericSansSerif, points * 100 / 72, style, GraphicsUnit.World);

        internal void Draw(Graphics g, RectangleF margins)
        {
            var items = new List<(string Kind, RectangleF Box, string Tail)>();
            foreach (var line in lines)
            {
                var m = element.Match(line.Trim());
                if (!m.Success) continue;
                Func<int, float, float, float> at = (i, from, to) => (m.Groups[i].Value.StartsWith("-") ? to : from) + Number(m.Groups[i].Value) / 2.54f * 100;
                items.Add((m.Groups[1].Value.ToUpperInvariant(), RectangleF.FromLTRB(at(2, margins.Left, margins.Right), at(3, margins.Top, margins.Bottom), at(4, margins.Left, margins.Right), at(5, margins.Top, margins.Bottom)), m.Groups[6].Value.Trim()));
            }
            var map = items.Where(i => i.Kind == "MAP").Select(i => i.Box).DefaultIfEmpty(margins).First();
            if (lines.Count == 0) items.Add(("MAP", map, ""));
            // The extent shown in the map's rectangle: the wanted one widened to the rectangle's shape, or the rectangle at the wanted scale.
            double cx = (extent.XMin + extent.XMax) / 2, cy = (extent.YMin + extent.YMax) / 2, perUnit;
            if (scale > 0) perUnit = 0.0254 / 100 / scale;
            else perUnit = Math.Max((extent.XMax - extent.XMin) / Math.Max(map.Width, 1), (extent.YMax - extent.YMin) / Math.Max(map.Height, 1));
            var shown = new TGIS_Extent(cx - map.Width / 2 * perUnit, cy - map.Height / 2 * perUnit, cx + map.Width / 2 * perUnit, cy + map.Height / 2 * perUnit);
            foreach (var (kind, box, rest) in items)
            {
                if (box.Width <= 0 || box.Height <= 0) continue;
                var state = g.Save();
                if (kind != "FRAME") g.IntersectClip(box);
                DrawItem(g, kind, box, rest, shown, perUnit);
                g.Restore(state);
            }
        }

        void DrawItem(Graphics g, string kind, RectangleF box, string rest, TGIS_Extent shown, double perUnit)
        {
            var cw = colourWidth.Match(rest);
            switch (kind)
            {
                case "BOX":
                    if (cw.Success) using (var b = new SolidBrush(Rgb(cw, 1))) g.FillRectangle(b, box);
                    break;
                case "FRAME":
                    if (cw.Success && cw.Groups[4].Success && Number(cw.Groups[4].Value) > 0)
                        using (var pen = new Pen(Rgb(cw, 1), Number(cw.Groups[4].Value) / 25.4f * 100))
                            g.DrawRectangle(pen, box.X, box.Y, box.Width, box.Height);
                    break;
                case "MAP":
                    g.TranslateTransform(box.X, box.Y);
                    viewer.RenderTo(g, shown, (int)Math.Round(box.Width), (int)Math.Round(box.Height));
                    break;
                case "TEXT":
                    var t = text.Match(rest);
                    if (!t.Success || t.Groups[9].Value.Length == 0) break;
                    var style = FontStyle.Regular;
                    foreach (var f in t.Groups[7].Value.Split(':')) if (Enum.TryParse(f.Trim(), out FontStyle fs)) style |= fs;
                    var align = t.Groups[1].Value == "CENTER" ? StringAlignment.Center : t.Groups[1].Value == "RIGHTJUSTIFY" ? StringAlignment.Far : StringAlignment.Near;
                    using (var font = new Font(t.Groups[5].Value, Number(t.Groups[6].Value) * 100 / 72, style, GraphicsUnit.World))
                    using (var b = new SolidBrush(Rgb(t, 2)))
                        g.DrawString(t.Groups[9].Value, font, b, box, new StringFormat { Alignment = align });
                    break;
                case "GRAPHIC":
                    var name = rest.Trim('"');
                    var file = Path.Combine(folder ?? "", name.Replace('\\', Path.DirectorySeparatorChar));
                    if (name.Length == 0 || !File.Exists(file)) break;
                    using (var img = Image.FromFile(file))
                    {
                        float k = Math.Min(box.Width / img.Width, box.Height / img.Height);
                        g.DrawImage(img, box.X + (box.Width - img.Width * k) / 2, box.Y + (box.Height - img.Height * k) / 2, img.Width * k, img.Height * k);
                    }
                    break;
                // The printed legend takes only the layer captions and, for vector layers, the
                // default area and outline colours. Ignoring section queries and each shape's own
                // params, it stays simpler than the TatukGIS printed legend.
                case "LEGEND":
                    using (var font = OnPage(legend?.FontTitle, legend?.FontTitle?.SizeInPoints ?? 8, legend?.FontTitle?.Style ?? FontStyle.Regular))
                    {
                        float y = box.Y, h = font.GetHeight(g) * 1.3f;
                        foreach (var l in Enumerable.Reverse(viewer.Items).Where(x => !x.HideFromLegend && x.Active))
                        {
                            if (l is TGIS_LayerVector v)
                            {
                                using (var b = new SolidBrush(v.Params.Area.Color)) g.FillRectangle(b, box.X, y + h * 0.15f, h, h * 0.7f);
                                using (var pen = new Pen(v.Params.Area.OutlineColor)) g.DrawRectangle(pen, box.X, y + h * 0.15f, h, h * 0.7f);
                            }
                            g.DrawString(l.Caption, font, Brushes.Black, box.X + h * 1.4f, y);
                            y += h;
                        }
                    }
                    break;
                // The label always ends in " m", whatever the map's units and the scale control's
                // Units or UnitsEPSG, because this stub does not convert lengths as TatukGIS does.
                case "SCALE":
                    // A bar of four parts whose length is a round number of map units (1, 2 or 5 times a power of ten).
                    double most = box.Width * 0.8 * perUnit, length = Math.Pow(10, Math.Floor(Math.Log10(most)));
                    if (length * 5 <= most) length *= 5; else if (length * 2 <= most) length *= 2;
                    float width = (float)(length / perUnit), part = width / 4, bar = Math.Min(box.Height / 3, 12);
                    for (int i = 0; i < 4; i++)
                        using (var b = new SolidBrush(i % 2 == 0 ? (scaleBar?.DividerColor1 ?? Color.Black) : (scaleBar?.DividerColor2 ?? Color.White)))
                            g.FillRectangle(b, box.X + i * part, box.Y, part, bar);
                    g.DrawRectangle(Pens.Black, box.X, box.Y, width, bar);
                    using (var font = OnPage(scaleBar?.Font, scaleBar?.Font?.SizeInPoints ?? 8, FontStyle.Regular))
                    using (var b = new SolidBrush(scaleBar != null && scaleBar.TextColor != Color.Empty ? scaleBar.TextColor : Color.Black))
                    {
                        g.DrawString("0", font, b, box.X, box.Y + bar);
                        var label = length.ToString(System.Globalization.CultureInfo.InvariantCulture) + " m";
                        g.DrawString(label, font, b, box.X + width - g.MeasureString(label, font).Width, box.Y + bar);
                    }
                    break;
            }
        }
    }
}
