// Stand-in for Telerik UI for WinForms, written for this project: elements that draw a fill, a
// border and a line of text (VisualElement, LightVisualElement, RadLabelElement).
using System;
using System.Drawing;
using Telerik.WinControls.Paint;

namespace Telerik.WinControls
{
    public class VisualElement : RadElement
    {
        static readonly Graphics measureGraphics = Graphics.FromImage(new Bitmap(1, 1));
        Font font;
        string text = string.Empty;
        ContentAlignment textAlignment = ContentAlignment.MiddleLeft;

        internal Color BackColor { get; set; } = Color.Empty;

        /// <summary>The host control's colour (no element sets its own).</summary>
        internal Color ForeColor => ElementTree?.ForeColor ?? SystemColors.ControlText;

        /// <summary>Own font, else the host control's (the one element given a font, the chart title, has no children).</summary>
        public Font Font
        {
            get => font ?? ElementTree?.Font ?? System.Windows.Forms.Control.DefaultFont;
            set { if (Equals(font, value)) return; font = value; InvalidateLayout(); }
        }

        internal bool DrawFill { get; set; }

        internal bool DrawBorder { get; set; }

        /// <summary>
        /// Fixed to ControlDark in this stub, unlike Telerik UI for WinForms, where a
        /// LightVisualElement's BorderColor can be set per element.
        /// </summary>
        internal Color BorderColor => SystemColors.ControlDark;

        internal event EventHandler TextChanged;

        public virtual string Text
        {
            get => text;
            set
            {
                value = value ?? string.Empty;
                if (text == value) return;
                text = value;
                OnTextChanged(EventArgs.Empty);
                InvalidateLayout();
            }
        }

        public ContentAlignment TextAlignment
        {
            get => textAlignment;
            set { if (textAlignment == value) return; textAlignment = value; Invalidate(); }
        }

        internal void OnTextChanged(EventArgs e) => TextChanged?.Invoke(this, e);

        internal override SizeF MeasureContent(SizeF availableSize)
        {
            if (string.IsNullOrEmpty(Text)) return SizeF.Empty;
            return MeasureText(Text, Font);
        }

        internal static SizeF MeasureText(string text, Font font)
        {
            lock (measureGraphics)
            {
                SizeF s = measureGraphics.MeasureString(text, font);
                return new SizeF((float)Math.Ceiling(s.Width) + 6, (float)Math.Ceiling(Math.Max(s.Height, font.GetHeight())) + 2);
            }
        }

        internal static StringFormat FormatFor(ContentAlignment a)
        {
            return new StringFormat(StringFormatFlags.NoWrap) { Trimming = StringTrimming.EllipsisCharacter, Alignment = Horizontal(a), LineAlignment = Vertical(a) };
        }

        internal override void PaintElement(IGraphics graphics, Rectangle rectangle)
        {
            if (DrawFill && !BackColor.IsEmpty) graphics.FillRectangle(Bounds, BackColor);
            if (DrawBorder) graphics.DrawRectangle(Bounds, BorderColor);
            PaintText(graphics, rectangle);
        }

        /// <summary>Draws Text into the rectangle less the padding.</summary>
        internal virtual void PaintText(IGraphics graphics, Rectangle rectangle) => DrawText(graphics, rectangle, Text, TextAlignment);

        /// <summary>Draws a text into the rectangle less the padding.</summary>
        internal void DrawText(IGraphics graphics, Rectangle rectangle, string text, ContentAlignment alignment)
        {
            if (string.IsNullOrEmpty(text)) return;
            System.Windows.Forms.Padding p = Padding;
            Rectangle r = new Rectangle(rectangle.X + p.Left, rectangle.Y + p.Top, rectangle.Width - p.Horizontal, rectangle.Height - p.Vertical);
            using (StringFormat f = FormatFor(alignment))
                graphics.DrawString(text, r, Font, ForeColor, f);
        }
    }

    /// <summary>
    /// Adds nothing in this stub, unlike Telerik UI for WinForms, where LightVisualElement brings
    /// its own fill, border and image settings.
    /// </summary>
    public class LightVisualElement : VisualElement
    {
    }
}

namespace Telerik.WinControls.UI
{
    /// <summary>A line of text.</summary>
    public class RadLabelElement : LightVisualElement
    {
        public RadLabelElement()
        {
            StretchHorizontally = false;
            StretchVertically = false;
        }
    }
}
