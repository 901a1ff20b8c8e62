// Stand-in for Telerik UI for WinForms, written for this project: primitives (a border, and a text
// that understands the little HTML-like markup the project's formulas use: <html> and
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
        FitToParentBounds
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
        /// <summary>Set by the program to FitToParentBounds; the text is always shrunk to fit.</summary>
        public RadFitToSizeMode FitToSizeMode { get; set; }

        /// <summary>Draws the text at the primitive's Bounds on the given surface.</summary>
        public void PaintPrimitive(IGraphics graphics, float angle, SizeF scale)
        {
            if (Visibility != ElementVisibility.Visible) return;
            DrawMarkup((Graphics)graphics.UnderlayGraphics, Text, Bounds, Font, ForeColor);
        }

        static readonly Regex Token = new Regex(@"<(/?)(\w+)([^>]*)>|[^<]+|<", RegexOptions.Compiled);
        const string SymbolLatin = "ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz";
        const string SymbolGreek = "ΑΒΧΔΕΦΓΗΙϑΚΛΜΝΟΠΘΡΣΤΥςΩΞΨΖαβχδεφγηιϕκλμνοπθρστυϖωξψζ";

        /// <summary>The texts between the tags; other tags than span are left out.</summary>
        static List<string> Parse(string text)
        {
            var runs = new List<string>();
            var symbol = new Stack<bool>();
            bool inSymbol = false;
            foreach (Match m in Token.Matches(text ?? string.Empty))
            {
                if (m.Groups[2].Success)
                {
                    string tag = m.Groups[2].Value.ToLowerInvariant();
                    bool close = m.Groups[1].Value == "/";
                    if (tag == "span")
                    {
                        if (close) inSymbol = symbol.Count > 0 && symbol.Pop();
                        else { symbol.Push(inSymbol); inSymbol = m.Groups[3].Value.IndexOf("symbol", StringComparison.OrdinalIgnoreCase) >= 0; }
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
                runs.Add(t);
            }
            return runs;
        }

        /// <summary>Draws the runs in one line, left and vertically centred in bounds, shrinking the font until it fits.</summary>
        static void DrawMarkup(Graphics g, string text, Rectangle bounds, Font font, Color color)
        {
            List<string> runs = Parse(text);
            if (runs.Count == 0 || bounds.Width <= 0 || bounds.Height <= 0) return;
            float size = font.Size;
            var widths = new float[runs.Count];
            StringFormat f = StringFormat.GenericTypographic;
            Font rf = null;
            while (true)
            {
                rf?.Dispose();
                rf = new Font(font.FontFamily, size, font.Style, font.Unit);
                float width = 0;
                for (int i = 0; i < runs.Count; i++)
                {
                    widths[i] = g.MeasureString(runs[i], rf, PointF.Empty, f).Width;
                    width += widths[i];
                }
                if (width <= bounds.Width - 2 || size <= 6) break;
                size = Math.Max(6, size * (bounds.Width - 2) / width - 0.1f);
            }
            float x = bounds.X + 2;
            float y = bounds.Y + (bounds.Height - rf.GetHeight(g)) / 2;
            var state = g.Save();
            g.IntersectClip(bounds);
            using (rf)
            using (var brush = new SolidBrush(color))
                for (int i = 0; i < runs.Count; i++)
                {
                    g.DrawString(runs[i], rf, brush, x, y, f);
                    x += widths[i];
                }
            g.Restore(state);
        }
    }
}
