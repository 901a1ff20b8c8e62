// Stand-in for Telerik UI for WinForms, written for this project: primitives (a border, and a text
// that understands the little HTML-like markup the project's formulas use: <html>, <b>, <i>, <u>,
// <span style='font-family:symbol'>, where the symbol font's Latin letters stand for Greek ones).
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Text.RegularExpressions;
using Telerik.WinControls.Paint;

namespace Telerik.WinControls.Primitives
{
    public enum RadFitToSizeMode
    {
        FitToParentBounds,
        FitToParentPadding
    }

    /// <summary>A one-pixel frame around its bounds in BorderColor.</summary>
    public class BorderPrimitive : VisualElement
    {
        internal override void PaintElement(IGraphics graphics, Rectangle rectangle)
        {
            graphics.DrawRectangle(Bounds, BorderColor);
        }
    }

    public class TextPrimitive : VisualElement
    {
        public RadFitToSizeMode FitToSizeMode { get; set; } = RadFitToSizeMode.FitToParentPadding;

        /// <summary>Draws the text at the primitive's Bounds on the given surface.</summary>
        public void PaintPrimitive(IGraphics graphics, float angle, SizeF scale)
        {
            if (Visibility != ElementVisibility.Visible) return;
            DrawMarkup((Graphics)graphics.UnderlayGraphics, Text, Bounds, Font, ForeColor, TextAlignment, FitToSizeMode == RadFitToSizeMode.FitToParentBounds);
        }

        internal override void PaintText(IGraphics graphics, Rectangle rectangle)
        {
            DrawMarkup((Graphics)graphics.UnderlayGraphics, Text, rectangle, Font, ForeColor, TextAlignment, FitToSizeMode == RadFitToSizeMode.FitToParentBounds);
        }

        struct Run
        {
            public string Text;
            public FontStyle Style;
        }

        static readonly Regex Token = new Regex(@"<(/?)(\w+)([^>]*)>|[^<]+|<", RegexOptions.Compiled);
        const string SymbolLatin = "ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz";
        const string SymbolGreek = "ΑΒΧΔΕΦΓΗΙϑΚΛΜΝΟΠΘΡΣΤΥςΩΞΨΖαβχδεφγηιϕκλμνοπθρστυϖωξψζ";

        static List<Run> Parse(string text)
        {
            var runs = new List<Run>();
            var styles = new Stack<FontStyle>();
            var symbol = new Stack<bool>();
            FontStyle style = FontStyle.Regular;
            bool inSymbol = false;
            foreach (Match m in Token.Matches(text ?? string.Empty))
            {
                if (m.Groups[2].Success)
                {
                    string tag = m.Groups[2].Value.ToLowerInvariant();
                    bool close = m.Groups[1].Value == "/";
                    if (tag == "b" || tag == "i" || tag == "u")
                    {
                        FontStyle s = tag == "b" ? FontStyle.Bold : tag == "i" ? FontStyle.Italic : FontStyle.Underline;
                        if (close) style = styles.Count > 0 ? styles.Pop() : FontStyle.Regular;
                        else { styles.Push(style); style |= s; }
                    }
                    else if (tag == "span")
                    {
                        if (close) inSymbol = symbol.Count > 0 && symbol.Pop();
                        else { symbol.Push(inSymbol); inSymbol = m.Groups[3].Value.IndexOf("symbol", StringComparison.OrdinalIgnoreCase) >= 0; }
                    }
                    else if (tag == "br")
                    {
                        runs.Add(new Run { Text = " ", Style = style });
                    }
                    continue;
                }
                string t = System.Net.WebUtility.HtmlDecode(m.Value);
                if (inSymbol)
                {
                    char[] c = t.ToCharArray();
                    for (int i = 0; i < c.Length; i++)
                    {
                        int k = SymbolLatin.IndexOf(c[i]);
                        if (k >= 0) c[i] = SymbolGreek[k];
                    }
                    t = new string(c);
                }
                runs.Add(new Run { Text = t, Style = style });
            }
            return runs;
        }

        /// <summary>Draws the runs in one line inside bounds; with fit, shrinks the font until it fits.</summary>
        internal static void DrawMarkup(Graphics g, string text, Rectangle bounds, Font font, Color color, ContentAlignment alignment, bool fit)
        {
            List<Run> runs = Parse(text);
            if (runs.Count == 0 || bounds.Width <= 0 || bounds.Height <= 0) return;
            float size = font.Size;
            float width;
            StringFormat f = StringFormat.GenericTypographic;
            while (true)
            {
                width = 0;
                foreach (Run r in runs)
                    using (var rf = new Font(font.FontFamily, size, font.Style | r.Style, font.Unit))
                        width += g.MeasureString(r.Text, rf, PointF.Empty, f).Width;
                if (!fit || width <= bounds.Width - 2 || size <= 6) break;
                size = Math.Max(6, size * (bounds.Width - 2) / width - 0.1f);
            }
            float x = bounds.X + 2;
            if ((alignment & (ContentAlignment.TopCenter | ContentAlignment.MiddleCenter | ContentAlignment.BottomCenter)) != 0) x = bounds.X + (bounds.Width - width) / 2;
            else if ((alignment & (ContentAlignment.TopRight | ContentAlignment.MiddleRight | ContentAlignment.BottomRight)) != 0) x = bounds.Right - width - 2;
            var state = g.Save();
            g.IntersectClip(bounds);
            using (var brush = new SolidBrush(color))
                foreach (Run r in runs)
                    using (var rf = new Font(font.FontFamily, size, font.Style | r.Style, font.Unit))
                    {
                        float h = rf.GetHeight(g);
                        float y = bounds.Y + (bounds.Height - h) / 2;
                        if ((alignment & (ContentAlignment.TopLeft | ContentAlignment.TopCenter | ContentAlignment.TopRight)) != 0) y = bounds.Y + 1;
                        g.DrawString(r.Text, rf, brush, x, y, f);
                        x += g.MeasureString(r.Text, rf, PointF.Empty, f).Width;
                    }
            g.Restore(state);
        }
    }
}
