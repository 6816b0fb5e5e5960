// Stand-in for the devDept Eyeshot labels: each holds its anchor point and what it shows.
using System.Drawing;
using devDept.Geometry;

namespace devDept.Eyeshot.Labels
{
    public abstract class Label
    {
        public Point3D AnchorPoint;
        public bool Selected;
        public bool Visible = true;
        protected Label(double x, double y, double z) { AnchorPoint = new Point3D(x, y, z); }
    }

    /// <summary>Text with a leader line from the anchor point, shifted by Offset (pixels).</summary>
    public class LeaderAndText : Label
    {
        public string Text;
        public Font Font;
        public Color Color;
        public Vector2D Offset;
        public LeaderAndText(double x, double y, double z, string text, Font font, Color color, Vector2D offset) : base(x, y, z)
        { Text = text; Font = font; Color = color; Offset = offset; }
    }

    /// <summary>Image shown at the anchor point.</summary>
    public class ImageOnly : Label
    {
        public Bitmap Image;
        public ImageOnly(double x, double y, double z, Bitmap image) : base(x, y, z) { Image = image; }
    }
}
