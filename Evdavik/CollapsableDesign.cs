/*
 * Paints the parts of a collapsible box: the expand/collapse icon, the header background and the
 * frame. Flags from CollapseBox.CollapseBoxState pick the colours and glyphs. The base class draws
 * with plain rectangles and lines. The round variant overrides the header and frame methods to
 * fill and stroke rounded paths built from two RoundRectangle shapes set up in its constructor.
 * Icon images are optional: until AddImage is first called, the icon is drawn by hand and IconSize
 * reports 10×10.
 */
using System.Drawing;
using System.Drawing.Design;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace Evdavik
{
	public class CollapsableDesign
	{
		/// <summary>
		/// Null until the first AddImage; IconSize and DrawCollapseIcon test it to choose between
		/// the image icons and the hand-drawn ones.
		/// </summary>
		protected ImageList m_images = null;
		
		public Size IconSize
		{
			get
			{
				if(m_images==null)
					return new Size(10,10);
				else
					return m_images.ImageSize;
			}
		}
		
		public void AddImage(Image img) 
		{
			if (m_images==null)
			{
				m_images = new ImageList();
				// Magenta pixels of every added image are treated as transparent when drawn.
				m_images.TransparentColor = System.Drawing.Color.Magenta;
			}
			// Order matters: DrawCollapseIcon shows index 0 when collapsed and index 1 when
			// expanded, so the collapsed image must be added first.
			m_images.Images.Add(img);                
		}
		
		public virtual void DrawCollapseIcon(Rectangle r, CollapseBox.CollapseBoxState state, PaintEventArgs e)
		{
			if(m_images==null)
			{
				e.Graphics.FillRectangle(Brushes.White, r);
				e.Graphics.DrawRectangle(Pens.Black, r);
				// A bar inset 2 px from each side forms a minus sign, and the collapsed state adds
				// a vertical bar to make a plus; for r at x 0 with width 10, the bar runs from x 2
				// to x 8 at mid height.
				e.Graphics.DrawLine(Pens.Black, r.Left+2, r.Top+r.Height/2, r.Right-2, r.Top+r.Height/2);
				if((state&CollapseBox.CollapseBoxState.collapsed)!=0)
					e.Graphics.DrawLine(Pens.Black, r.Left+r.Width/2, r.Top+2, r.Left+r.Width/2, r.Bottom-2);
			}
			else
			{
				// DrawImageUnscaled keeps the image's own size, so r supplies only the top-left
				// corner.
				e.Graphics.DrawImageUnscaled(m_images.Images[(state&CollapseBox.CollapseBoxState.collapsed)!=0? 0 : 1], r.Left, r.Top );
			}
		}
		
		public virtual void DrawHeaderRectangle(CollapseBox c, PaintEventArgs e, CollapseBox.CollapseBoxState state)
		{
			bool bHover = (state & CollapseBox.CollapseBoxState.hover)!=0;
			
			// The gradient spans y 0 to 50 in control coordinates rather than the header's own
			// bounds, so a header lower down or taller than 50 px shows the brush's repeating
			// tile.
			using (Brush b = new LinearGradientBrush(new Point(0, 0), new Point(0, 50), bHover ? Color.RoyalBlue : Color.DarkGray, bHover ? Color.LightBlue : Color.LightGray))
			{
				e.Graphics.FillRectangle( b, c.HeaderRectangle );
			}
		}
		
		public virtual void DrawFrame(CollapseBox c, PaintEventArgs e, CollapseBox.CollapseBoxState state)
		{
			Rectangle HeaderRect = c.HeaderRectangle;
			Rectangle FrameRect = c.DisplayRectangle;
			PointF[] pa = new PointF[4];
			
			using (Pen p = new Pen(Color.FromArgb(128, Color.Blue)))
			{
				// The four points trace an open U from the header's bottom-left, down the left
				// side, along the bottom and back up the right, leaving the header line undrawn;
				// the -1 keeps the right and bottom lines on the last pixel inside.
				pa[0] = new PointF(HeaderRect.Left, HeaderRect.Bottom-1);
				pa[1] = new PointF(FrameRect.Left, FrameRect.Bottom-1);
				pa[2] = new PointF(FrameRect.Right-1, FrameRect.Bottom-1);
				pa[3] = new PointF(HeaderRect.Right-1, HeaderRect.Bottom-1);
				
				e.Graphics.DrawLines(p, pa);
				
				// The resize marker sits 2 px below the frame and spans the middle 80% of its
				// width; for a bottom edge from x 0 to 200 it runs from 20 to 180.
				if((state&CollapseBox.CollapseBoxState.resizable)!=0)
					e.Graphics.DrawLine(p, pa[1].X+.1f*(pa[2].X-pa[1].X), pa[1].Y+2, pa[1].X+.9f*(pa[2].X-pa[1].X), pa[1].Y+2);
			}
		}
	}

	
	public class RoundCollapsableDesign : CollapsableDesign
	{
		RoundRectangle m_frame;
		RoundRectangle m_header;
		
		public RoundCollapsableDesign()
		{
			// The frame is rounded only at its bottom corners and draws its left, right and bottom
			// edges, so its top stays open under the header.
			m_frame = new RoundRectangle();
			m_frame.Radius = 10f;
			m_frame.Rounds = RoundRectangle.Round.LeftBottom | RoundRectangle.Round.RightBottom;
			m_frame.Edges = RoundRectangle.Edge.Left | RoundRectangle.Edge.Right | RoundRectangle.Edge.Bottom;

			m_header = new RoundRectangle();
			m_header.Radius = 10f;
			m_header.Rounds = RoundRectangle.Round.LeftTop | RoundRectangle.Round.RightTop;
			
		}
		
		public override void DrawHeaderRectangle(CollapseBox c, PaintEventArgs e, CollapseBox.CollapseBoxState state)
		{
			// m_header is shared between calls, so its bottom corners are switched on or off at
			// every paint; a collapsed header is the whole box and needs all four corners rounded.
			if((state&CollapseBox.CollapseBoxState.collapsed)!=0)
			{
				m_header.Rounds |= RoundRectangle.Round.LeftBottom | RoundRectangle.Round.RightBottom;
			}
			else
			{
				m_header.Rounds &= ~(RoundRectangle.Round.LeftBottom | RoundRectangle.Round.RightBottom);
			}

			
			Color c1, c2;
			// Focus takes precedence over hover, which takes precedence over the plain grey.
			if((state&CollapseBox.CollapseBoxState.focused)!=0)
			{
				c1 = Color.RoyalBlue;
				c2 = Color.LightBlue;
			}
			else if((state&CollapseBox.CollapseBoxState.hover)!=0)
			{
				c1 = Color.DarkRed;
				c2 = Color.Orange;
			}
			else
			{
				c1 = Color.DarkGray;
				c2 = Color.LightGray;
			}
			using (GraphicsPath p = m_header.Path(c.HeaderRectangle)) 
			using (Brush b = new LinearGradientBrush(new Point(0, 0), new Point(0, 50), c1, c2 ))
					e.Graphics.FillPath( b, p );
		}

		public override void DrawFrame(CollapseBox c, PaintEventArgs e, CollapseBox.CollapseBoxState state)
		{
			Rectangle FrameRect = c.DisplayRectangle;
			// The frame path starts below the header and loses the header's height; one pixel
			// comes off the width so the right edge is drawn inside the control.
			FrameRect.Y += c.HeaderRectangle.Height;
			FrameRect.Width -= 1;
			FrameRect.Height -= c.HeaderRectangle.Height;
			using (GraphicsPath p = m_frame.Path(FrameRect))
			using (Pen p1 = new Pen(Color.FromArgb(64, Color.Blue)))
			{
				e.Graphics.DrawPath( p1, p );
				
				// Same marker as in the base class, measured from the rounded frame rectangle's
				// bottom.
				if((state&CollapseBox.CollapseBoxState.resizable)!=0)
					e.Graphics.DrawLine(p1, FrameRect.X+.1f*FrameRect.Width, FrameRect.Bottom+2, FrameRect.X+.9f*FrameRect.Width, FrameRect.Bottom+2);
			}
		}
	}
}
