/*
 * Draws a header line above the page margins and a footer line below them on each printed page,
 * then lets PrintPage handlers draw the content. OnBeginPrint resets the page counter and
 * OnPrintPage advances it, so each job numbers from 1. Each line has up to three parts, aligned
 * left, centre and right, with placeholders filled in by HeaderFooter.Expand.
 */
using System;
using System.Drawing;
using System.Drawing.Printing;

namespace Evdavik.Render
{
    /// <summary>
    /// A PrintDocument that writes the HeaderFooter lines above and below the margins of every page;
    /// PrintPage handlers draw the content inside MarginBounds.
    /// </summary>
    public class HeadedPrintDocument : PrintDocument
    {
        public HeaderFooter HeaderFooter;
        public string FileName = string.Empty;
        public string Company = string.Empty;
        public DateTime Modified = DateTime.Now;
        public int PageCount = 1;
        public Font Font = new Font("Arial", 8f);

        private int m_page;

        protected override void OnBeginPrint(PrintEventArgs e)
        {
            // OnPrintPage increments before drawing, so the first page prints as 1.
            m_page = 0;
            base.OnBeginPrint(e);
        }

        protected override void OnPrintPage(PrintPageEventArgs e)
        {
            m_page++;
            if (HeaderFooter != null)
            {
                Rectangle m = e.MarginBounds;
                float h = Font.GetHeight(e.Graphics);
                // The header sits one font height plus 4 pixels above the top margin: with top 100
                // and height 12, it starts at 84.
                PrintLine(e.Graphics, HeaderFooter.header, new RectangleF(m.Left, m.Top - h - 4, m.Width, h));
                PrintLine(e.Graphics, HeaderFooter.footer, new RectangleF(m.Left, m.Bottom + 4, m.Width, h));
            }
            // Called after the lines are drawn, so PrintPage handlers run last on each page.
            base.OnPrintPage(e);
        }

        private void PrintLine(Graphics g, string[] parts, RectangleF r)
        {
            DateTime now = DateTime.Now;
            StringAlignment[] align = { StringAlignment.Near, StringAlignment.Center, StringAlignment.Far };
            // A null array draws nothing, and parts beyond the third are ignored.
            for (int i = 0; i < 3 && parts != null && i < parts.Length; i++)
            {
                string s = HeaderFooter.Expand(parts[i], m_page, PageCount, FileName, Company, Modified, now);
                // Parts that expand to an empty string are skipped.
                if (s.Length == 0)
                    continue;
                using (StringFormat f = new StringFormat { Alignment = align[i] })
                    g.DrawString(s, Font, Brushes.Black, r, f);
            }
        }
    }
}
