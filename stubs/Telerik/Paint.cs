// Stand-in for Telerik UI for WinForms, written for this project: the drawing surface the elements
// paint on, a thin layer over a System.Drawing.Graphics.
using System.Drawing;

namespace Telerik.WinControls.Paint
{
    /// <summary>
    /// This stub's interface has only these five members, unlike Telerik's IGraphics, which
    /// declares many more drawing methods.
    /// </summary>
    public interface IGraphics
    {
        /// <summary>The System.Drawing.Graphics underneath.</summary>
        object UnderlayGraphics { get; }

        void FillRectangle(Rectangle rectangle, Color color);

        void DrawRectangle(Rectangle rectangle, Color color);

        void DrawLine(Color color, int x1, int y1, int x2, int y2);

        void DrawString(string text, Rectangle rectangle, Font font, Color color, StringFormat format);
    }

    internal class RadGdiGraphics : IGraphics
    {
        readonly Graphics graphics;

        public RadGdiGraphics(Graphics graphics)
        {
            this.graphics = graphics;
        }

        public object UnderlayGraphics => graphics;

        public void FillRectangle(Rectangle rectangle, Color color)
        {
            if (color.A == 0) return;
            using (var b = new SolidBrush(color))
                graphics.FillRectangle(b, rectangle);
        }

        public void DrawRectangle(Rectangle rectangle, Color color)
        {
            if (color.A == 0) return;
            using (var p = new Pen(color))
                graphics.DrawRectangle(p, rectangle.X, rectangle.Y, rectangle.Width - 1, rectangle.Height - 1);
        }

        public void DrawLine(Color color, int x1, int y1, int x2, int y2)
        {
            using (var p = new Pen(color))
                graphics.DrawLine(p, x1, y1, x2, y2);
        }

        public void DrawString(string text, Rectangle rectangle, Font font, Color color, StringFormat format)
        {
            using (var b = new SolidBrush(color))
                graphics.DrawString(text, font, b, rectangle, format);
        }
    }
}
