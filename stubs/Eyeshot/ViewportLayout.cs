// Stand-in for the devDept Eyeshot viewport control: holds entities, labels, camera and display settings, draws a plain top view, needs no licence key.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.Drawing.Printing;
using System.IO;
using System.Linq;
using System.Runtime.Serialization;
using System.Runtime.Serialization.Formatters.Binary;
using System.Windows.Forms;
using devDept.Eyeshot.Entities;
using devDept.Geometry;

namespace devDept.Eyeshot
{
    public enum actionType { None, Zoom, Pan, Rotate, ZoomWindow, SelectByPick, SelectByBox, SelectByPolygon, SelectVisibleByPick }
    public enum viewType { Top, Bottom, Front, Rear, Left, Right, Isometric }
    public enum shadowType { None, Simple_Planar, Realistic_Planar }
    public enum edgeColorMethodType { SingleColor, EntityColor, Simple }
    public enum silhouettesDrawingType { None, SilhouettesOverEverything, LastFrame, Always }

    /// <summary>Camera looking at Target from Distance along its rotated Z axis.</summary>
    public class Camera
    {
        public Point3D Target = new Point3D();
        public Quaternion Rotation = new Quaternion();
        public double Distance = 100;
        public Point3D Location { get { return Target + Rotation.Rotate(Vector3D.AxisZ * Distance); } }

        internal void CopyTo(Camera other)
        {
            other.Target = new Point3D(Target.X, Target.Y, Target.Z);
            other.Rotation = new Quaternion(Rotation.W, Rotation.X, Rotation.Y, Rotation.Z);
            other.Distance = Distance;
        }
    }

    public class EntityList : List<Entity>
    {
        public void Add(Entity entity, int layerIndex, Color color)
        {
            entity.LayerIndex = layerIndex;
            entity.Color = color;
            entity.ColorMethod = colorMethodType.byEntity;
            Add(entity);
        }
        public void ClearSelection() { foreach (var e in this) e.Selected = false; }
        public void DeleteSelected() { RemoveAll(e => e.Selected); }
        /// <summary>Rebuilds the entities' graphics; the stand-in keeps none.</summary>
        public void Regen() { }
    }

    public class LabelList : List<Labels.Label>
    {
        public void ClearSelection() { foreach (var l in this) l.Selected = false; }
    }

    public class Viewport : ICloneable
    {
        public Camera Camera = new Camera();
        public LabelList Labels = new LabelList();
        public object Clone() { return MemberwiseClone(); }
    }

    public class Material
    {
        public Bitmap TextureImage;
        public Material(Image image) { TextureImage = new Bitmap(image); }
    }

    public class MaterialKeyedCollection : Dictionary<string, Material>
    {
        public void Add(string name, Image image) { Add(name, new Material(image)); }
    }

    public class ClippingPlane
    {
        public bool Active;
        public double Distance;
        public Vector3D Normal = new Vector3D(1, 0, 0);
    }

    public class Grid { public bool Visible = true; }

    public class DisplayModeSettingsShaded { public edgeColorMethodType EdgeColorMethod; }

    public class DisplayModeSettingsRendered : DisplayModeSettingsShaded
    {
        public shadowType ShadowMode;
        public double ReflectionsIntensity;
        public bool PlanarReflections;
        public Color EdgeColor = Color.Black;
        public float EdgeThickness = 1;
        public silhouettesDrawingType SilhouettesDrawingMode;
    }

    public class HiddenLinesViewSettings { }

    /// <summary>Hidden-line print view; WorkCompleted runs when the view is done.</summary>
    public class HiddenLinesViewOnPaper
    {
        protected HiddenLinesViewSettings ViewSettings;
        public HiddenLinesViewOnPaper(HiddenLinesViewSettings data) { ViewSettings = data; }
        /// <summary>
        /// Nothing in this stub ever calls WorkCompleted, whereas Eyeshot calls it once the
        /// hidden-line view has been computed.
        /// </summary>
        protected virtual void WorkCompleted(ViewportLayout viewportLayout) { }
    }

    public class ViewportLayout : UserControl
    {
        public EntityList Entities = new EntityList();
        public List<Viewport> Viewports = new List<Viewport> { new Viewport() };
        public MaterialKeyedCollection Materials = new MaterialKeyedCollection();
        public DisplayModeSettingsRendered Rendered = new DisplayModeSettingsRendered();
        public DisplayModeSettingsShaded Shaded = new DisplayModeSettingsShaded();
        public Grid Grid = new Grid();
        public ClippingPlane ClippingPlane1 = new ClippingPlane(), ClippingPlane2 = new ClippingPlane(),
                             ClippingPlane3 = new ClippingPlane(), ClippingPlane4 = new ClippingPlane();
        public actionType ActionMode;
        public int PlanarShadowOpacity;
        public Color SelectionColor = Color.Yellow;
        public bool AutoHideLabels;
        public string PrintDocumentName = "";

        public event EventHandler SelectionChanged;
#pragma warning disable 67 // no 3D mouse device: never raised
        public event EventHandler<Mouse3D.ButtonEventArgs> Mouse3DButtonDown;
#pragma warning restore 67

        public ViewportLayout() { DoubleBuffered = true; BackColor = Color.White; }

        public LabelList Labels { get { return Viewports[0].Labels; } }
        public Camera Camera { get { return Viewports[0].Camera; } set { Viewports[0].Camera = value; } }

        /// <summary>The stand-in needs no licence: the key is neither checked nor kept.</summary>
        public void Unlock(string serialNumber) { }

        public void SaveCurrentView(Camera saved) { Camera.CopyTo(saved); }
        public void RestoreView(Camera saved) { saved.CopyTo(Camera); }
        /// <summary>
        /// The body is empty here, while Eyeshot recomputes the camera's near and far clipping
        /// planes from the scene.
        /// </summary>
        public void AdjustNearAndFarPlanes() { }

        /// <summary>
        /// Only Bottom and Front get their own rotation here, and Rear, Left, Right and Isometric
        /// fall back to the top view's identity rotation, while Eyeshot turns the camera to each
        /// named view.
        /// </summary>
        public void SetView(viewType view)
        {
            switch (view)
            {
                case viewType.Bottom: Camera.Rotation = new Quaternion(new Vector3D(1, 0, 0), 180); break;
                case viewType.Front: Camera.Rotation = new Quaternion(new Vector3D(1, 0, 0), 90); break;
                default: Camera.Rotation = new Quaternion(); break;
            }
        }

        /// <summary>Centres the camera on the visible entities, moves it back to see them all and repaints.</summary>
        public void ZoomFit()
        {
            var pts = Entities.Where(e => e.Visible).SelectMany(e => e.GetPoints()).Where(p => p != null).ToList();
            if (pts.Count == 0) return;
            double x0 = pts.Min(p => p.X), x1 = pts.Max(p => p.X), y0 = pts.Min(p => p.Y), y1 = pts.Max(p => p.Y), z0 = pts.Min(p => p.Z), z1 = pts.Max(p => p.Z);
            Camera.Target = new Point3D((x0 + x1) / 2, (y0 + y1) / 2, (z0 + z1) / 2);
            Camera.Distance = Math.Max(1, Math.Max(x1 - x0, y1 - y0) * 1.1);
            Invalidate();
        }

        /// <summary>Zooms in by 10 % per step (out for negative steps).</summary>
        public void ZoomCamera(int steps) { Camera.Distance *= Math.Pow(0.9, steps); }

        // Top view: world units per pixel follow the camera distance.
        double Scale(int w, int h) { return Camera.Distance / Math.Max(1, Math.Min(w, h)); }

        PointF ToScreen(Point3D p, int w, int h)
        {
            double s = Scale(w, h);
            return new PointF((float)(w / 2.0 + (p.X - Camera.Target.X) / s), (float)(h / 2.0 - (p.Y - Camera.Target.Y) / s));
        }

        /// <summary>
        /// The camera's rotation is ignored and Z is always 0, so the result lies on the XY plane
        /// of the top view, while Eyeshot unprojects the mouse position through the current camera.
        /// </summary>
        public Point3D ScreenToWorld(System.Drawing.Point mouseLocation)
        {
            double s = Scale(Width, Height);
            return new Point3D(Camera.Target.X + (mouseLocation.X - Width / 2.0) * s, Camera.Target.Y - (mouseLocation.Y - Height / 2.0) * s, 0);
        }

        /// <summary>Index of the topmost visible entity under the mouse in the top view, or -1.</summary>
        public int GetEntityUnderMouseCursor(System.Drawing.Point mouseLocation)
        {
            for (int i = Entities.Count - 1; i >= 0; i--)
            {
                Point3D hit; int v;
                if (Entities[i].Visible && FindClosestTriangle(Entities[i], mouseLocation, out hit, out v) >= 0) return i;
            }
            return -1;
        }

        /// <summary>Index of the entity's triangle under the mouse in the top view (-1 if none) and the point on it.</summary>
        public int FindClosestTriangle(Entity entity, System.Drawing.Point mouseLocation, out Point3D point, out int vertexIndex)
        {
            var w = ScreenToWorld(mouseLocation);
            point = null; vertexIndex = -1;
            int i = 0;
            foreach (var f in entity.GetFaces())
            {
                Point3D a = f[0], b = f[1], c = f[2];
                double d = (b.Y - c.Y) * (a.X - c.X) + (c.X - b.X) * (a.Y - c.Y);
                if (d != 0)
                {
                    double l1 = ((b.Y - c.Y) * (w.X - c.X) + (c.X - b.X) * (w.Y - c.Y)) / d;
                    double l2 = ((c.Y - a.Y) * (w.X - c.X) + (a.X - c.X) * (w.Y - c.Y)) / d, l3 = 1 - l1 - l2;
                    if (l1 >= 0 && l2 >= 0 && l3 >= 0)
                    {
                        point = new Point3D(w.X, w.Y, l1 * a.Z + l2 * b.Z + l3 * c.Z);
                        vertexIndex = 3 * i + (l1 >= l2 && l1 >= l3 ? 0 : l2 >= l3 ? 1 : 2);
                        return i;
                    }
                }
                i++;
            }
            return -1;
        }

        protected override void OnMouseClick(MouseEventArgs e)
        {
            base.OnMouseClick(e);
            if (ActionMode != actionType.SelectVisibleByPick && ActionMode != actionType.SelectByPick) return;
            int i = GetEntityUnderMouseCursor(e.Location);
            Entities.ClearSelection();
            if (i >= 0 && Entities[i].Selectable) Entities[i].Selected = true;
            Invalidate();
            SelectionChanged?.Invoke(this, EventArgs.Empty);
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            DrawScene(e.Graphics, Width, Height);
        }

        /// <summary>
        /// This draws every visible entity as a flat top-view projection whatever the camera's
        /// rotation. Of the labels it draws only LeaderAndText text, with no leader line or offset,
        /// while Eyeshot renders the scene in 3D and also draws ImageOnly labels.
        /// </summary>
        void DrawScene(Graphics g, int w, int h)
        {
            foreach (var ent in Entities.Where(x => x.Visible))
                using (var pen = new Pen(ent.Selected ? SelectionColor : ent.Color))
                {
                    foreach (var f in ent.GetFaces()) g.DrawPolygon(pen, f.Select(p => ToScreen(p, w, h)).ToArray());
                    if (!ent.GetFaces().Any())
                    {
                        var pts = ent.GetPoints().Select(p => ToScreen(p, w, h)).ToArray();
                        if (pts.Length > 1) g.DrawLines(pen, pts);
                        else foreach (var p in pts) g.DrawEllipse(pen, p.X - 2, p.Y - 2, 4, 4);
                    }
                }
            foreach (var l in Labels.OfType<Labels.LeaderAndText>().Where(x => x.Visible && x.Text != null))
                using (var b = new SolidBrush(l.Color))
                    g.DrawString(l.Text, l.Font ?? Font, b, ToScreen(l.AnchorPoint, w, h));
        }

        public Bitmap RenderToBitmap(Size size)
        {
            var bmp = new Bitmap(Math.Max(1, size.Width), Math.Max(1, size.Height));
            using (var g = Graphics.FromImage(bmp))
            {
                g.Clear(BackColor);
                DrawScene(g, bmp.Width, bmp.Height);
            }
            return bmp;
        }

        public void CopyToClipboardRaster(double scale = 1) { Clipboard.SetImage(RenderToBitmap(new Size((int)(Width * scale), (int)(Height * scale)))); }

        public void WriteToFileRaster(double scale, string fileName, ImageFormat format)
        {
            using (var bmp = RenderToBitmap(new Size((int)(Width * scale), (int)(Height * scale)))) bmp.Save(fileName, format);
        }

        public void PrintPreview(Size size)
        {
            var doc = new PrintDocument { DocumentName = PrintDocumentName };
            doc.PrintPage += (s, e) => { using (var bmp = RenderToBitmap(size)) e.Graphics.DrawImage(bmp, e.MarginBounds.Location); };
            using (var dlg = new PrintPreviewDialog { Document = doc }) dlg.ShowDialog(this);
        }

        /// <summary>Binary STL of the triangles of the (selected) entities.</summary>
        public void WriteBinarySTL(string fileName, bool selectedOnly)
        {
            var faces = Faces(selectedOnly);
            using (var w = new BinaryWriter(File.Create(fileName)))
            {
                w.Write(new byte[80]);
                w.Write((uint)faces.Count);
                foreach (var f in faces)
                {
                    var n = Vector3D.Cross(f[1] - f[0], f[2] - f[0]);
                    n.Normalize();
                    foreach (var v in new[] { n.X, n.Y, n.Z, f[0].X, f[0].Y, f[0].Z, f[1].X, f[1].Y, f[1].Z, f[2].X, f[2].Y, f[2].Z }) w.Write((float)v);
                    w.Write((ushort)0);
                }
            }
        }

        /// <summary>Wavefront OBJ of the triangles of the (selected) entities.</summary>
        public void WriteOBJ(string fileName, bool selectedOnly)
        {
            var ci = System.Globalization.CultureInfo.InvariantCulture;
            using (var w = new StreamWriter(fileName))
            {
                int n = 0;
                foreach (var f in Faces(selectedOnly))
                {
                    foreach (var v in f) w.WriteLine(string.Format(ci, "v {0} {1} {2}", v.X, v.Y, v.Z));
                    w.WriteLine("f {0} {1} {2}", n + 1, n + 2, n + 3);
                    n += 3;
                }
            }
        }

        List<Point3D[]> Faces(bool selectedOnly)
        {
            return Entities.Where(e => e.Visible && (!selectedOnly || e.Selected)).SelectMany(e => e.GetFaces()).ToList();
        }

        /// <summary>Saves the entities, with all their fields, in a binary file.</summary>
        public void SaveFile(string fileName)
        {
            using (var s = File.Create(fileName)) new BinaryFormatter { SurrogateSelector = new EntitySelector() }.Serialize(s, Entities.ToArray());
        }

        public void OpenFile(string fileName)
        {
            using (var s = File.OpenRead(fileName))
            {
                var loaded = (Entity[])new BinaryFormatter { SurrogateSelector = new EntitySelector() }.Deserialize(s);
                Entities.Clear();
                Entities.AddRange(loaded);
            }
        }

        class EntitySelector : ISurrogateSelector, ISerializationSurrogate
        {
            public void ChainSelector(ISurrogateSelector selector) { }
            public ISurrogateSelector GetNextSelector() { return null; }
            public ISerializationSurrogate GetSurrogate(Type type, StreamingContext context, out ISurrogateSelector selector)
            {
                selector = this;
                return typeof(Entity).IsAssignableFrom(type) ? this : null;
            }
            public void GetObjectData(object obj, SerializationInfo info, StreamingContext context) { Entity.Store(obj, info); }
            public object SetObjectData(object obj, SerializationInfo info, StreamingContext context, ISurrogateSelector selector)
            {
                Entity.Restore(obj, info);
                return obj;
            }
        }
    }

    public class SingleViewportLayout : ViewportLayout { }
}

namespace devDept.Eyeshot.Mouse3D
{
    /// <summary>Button of a 3D mouse; the stand-in has no 3D mouse device.</summary>
    public class ButtonEventArgs : EventArgs { }
}

namespace devDept.Eyeshot.Triangulation
{
    /// <summary>Delaunay triangulation (Bowyer-Watson) of points in their XY projection.</summary>
    public class Delaunay
    {
        readonly Point3D[] points;
        /// <summary>
        /// Triangulate never reads OutputType in this stub.
        /// </summary>
        public Entities.meshNatureType OutputType;

        public Delaunay(Point3D[] points) { this.points = points.Where(p => p != null).ToArray(); }
        /// <summary>
        /// The holes argument is ignored, so the triangulation also covers the holes, while
        /// Eyeshot's Delaunay leaves hole areas out.
        /// </summary>
        public Delaunay(Point2D[] points, Point2D[][] holes) { this.points = points.Where(p => p != null).Select(p => new Point3D(p.X, p.Y, 0)).ToArray(); }

        public void Triangulate(out Point3D[] vertices, out IndexTriangle[] triangles)
        {
            int n = points.Length;
            vertices = points;
            if (n < 3) { triangles = new IndexTriangle[0]; return; }
            double x0 = points.Min(p => p.X), x1 = points.Max(p => p.X), y0 = points.Min(p => p.Y), y1 = points.Max(p => p.Y);
            double d = Math.Max(x1 - x0, y1 - y0) * 20 + 1, cx = (x0 + x1) / 2, cy = (y0 + y1) / 2;
            var all = points.Concat(new[] { new Point3D(cx - d, cy - d, 0), new Point3D(cx + d, cy - d, 0), new Point3D(cx, cy + d, 0) }).ToArray();
            var tris = new List<int[]> { new[] { n, n + 1, n + 2 } };
            for (int i = 0; i < n; i++)
            {
                var bad = tris.Where(t => InCircle(all[t[0]], all[t[1]], all[t[2]], all[i])).ToList();
                var edges = bad.SelectMany(t => new[] { new[] { t[0], t[1] }, new[] { t[1], t[2] }, new[] { t[2], t[0] } }).ToList();
                var border = edges.Where(e => edges.Count(o => o[0] == e[1] && o[1] == e[0] || o[0] == e[0] && o[1] == e[1]) == 1);
                tris.RemoveAll(bad.Contains);
                tris.AddRange(border.Select(e => new[] { e[0], e[1], i }).ToList());
            }
            triangles = tris.Where(t => t.All(v => v < n)).Select(t => new IndexTriangle(t[0], t[1], t[2])).ToArray();
        }

        static bool InCircle(Point3D a, Point3D b, Point3D c, Point3D p)
        {
            double ax = a.X - p.X, ay = a.Y - p.Y, bx = b.X - p.X, by = b.Y - p.Y, cx = c.X - p.X, cy = c.Y - p.Y;
            double det = (ax * ax + ay * ay) * (bx * cy - cx * by) - (bx * bx + by * by) * (ax * cy - cx * ay) + (cx * cx + cy * cy) * (ax * by - bx * ay);
            double orient = (b.X - a.X) * (c.Y - a.Y) - (b.Y - a.Y) * (c.X - a.X);
            return orient > 0 ? det > 0 : det < 0;
        }
    }
}
