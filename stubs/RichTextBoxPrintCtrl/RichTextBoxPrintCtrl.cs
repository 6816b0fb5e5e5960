// Stand-in for the RichTextBoxPrintCtrl control: a RichTextBox whose Print lays its text onto printed pages.
using System;
using System.Drawing;
using System.Drawing.Printing;
using System.Windows.Forms;

namespace RichTextBoxPrintCtrl.RichTextBoxPrintCtrl
{
    public class RichTextBoxPrintCtrl : RichTextBox
    {
        /// <summary>
        /// Prints the characters from charFrom up to charTo that fit into the page's margin bounds
        /// and returns the index of the first character not printed (charTo when all fitted).
        /// </summary>
        public int Print(int charFrom, int charTo, PrintPageEventArgs e)
        {
            if (charFrom >= charTo || charFrom >= TextLength) return charTo;
            string text = Text.Substring(charFrom, Math.Min(charTo, TextLength) - charFrom);
            RectangleF area = e.MarginBounds;
            using (var format = new StringFormat(StringFormat.GenericTypographic))
            {
                format.Trimming = StringTrimming.Word;
                int fitted, lines;
                e.Graphics.MeasureString(text, Font, area.Size, format, out fitted, out lines);
                if (fitted <= 0) fitted = text.Length;
                using (var brush = new SolidBrush(ForeColor))
                    e.Graphics.DrawString(text.Substring(0, fitted), Font, brush, area, format);
                return charFrom + fitted;
            }
        }
    }
}
