/*
 * Styler for a StyledTextBox. The box shows the value as text, and validating the box writes the
 * text back. A small triangle in the corner opposite the text alignment is painted red and opens
 * the style menu when clicked. The constructor rejects any other owner type, which lets the
 * numeric subclasses cast the owner to TextBox.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using System.Collections.Generic;
using Evdavik.GlobalRes;

namespace Evdavik.Styles
{

    public class TextStyler : ControlStyler
    {
        public TextStyler(Control owner)
            : base(owner)
        {
            if (!(m_owner is StyledTextBox))
                throw new InvalidOperationException("Owner is no StyledTextBox");

            owner.Validating += new System.ComponentModel.CancelEventHandler(owner_Validating);
            (m_owner as StyledTextBox).InternalPaint += new PaintEventHandler(OnPaint);
        }

        /// <summary>
        /// The existing Cancel flag is passed in so GetData can keep it or set it, and the result
        /// is copied back to the event.
        /// </summary>
        void owner_Validating(object sender, System.ComponentModel.CancelEventArgs e)
        {
            bool cancel = e.Cancel;
            GetData(ref cancel);
            e.Cancel = cancel;
        }


        protected override Cursor DefaultCursor => Cursors.IBeam;

        protected override System.Drawing.Region InfoRegion
        {
            get
            {
                List<System.Drawing.Point> points = new List<System.Drawing.Point>();
                // Right-aligned boxes get a 7-pixel triangle in the top-left corner, and other
                // boxes a 10-pixel one in the top-right. A Width of 100 gives the points (90,0),
                // (100,0) and (100,10).
                if ((m_owner as TextBox).TextAlign == HorizontalAlignment.Right)
                {
                    points.Add(new System.Drawing.Point(0, 0));
                    points.Add(new System.Drawing.Point(7, 0));
                    points.Add(new System.Drawing.Point(0, 7));
                }
                else
                {
                    points.Add(new System.Drawing.Point(m_owner.Width - 10, 0));
                    points.Add(new System.Drawing.Point(m_owner.Width, 0));
                    points.Add(new System.Drawing.Point(m_owner.Width, 10));
                }
                using (System.Drawing.Drawing2D.GraphicsPath gp = new System.Drawing.Drawing2D.GraphicsPath())
                {
                    gp.AddPolygon(points.ToArray());

                    return new Region(gp);
                }
            }
        }

        protected override System.Drawing.Point MenuLocation
        {
            get
            {
                // The menu opens at the marker's outer edge: x 10 for right-aligned text,
                // otherwise the box's right edge.
                if ((m_owner as TextBox).TextAlign == HorizontalAlignment.Right)
                    return new System.Drawing.Point(10, 0);
                else
                    return new System.Drawing.Point(m_owner.Width, 0);
            }
        }

        protected override void OnMouseClick(object sender, System.Windows.Forms.MouseEventArgs e)
        {
            // Clicks outside the triangle are ignored. The region is disposed after the hit test
            // because each read of InfoRegion builds a new one.
            using (Region r = InfoRegion)
            if (r.IsVisible(e.Location))
                MyContextMenu.Show(m_owner, MenuLocation);
        }
        protected override void SetData(object value)
        {
            // A null value shows an empty box.
            if (value != null)
                m_owner.Text = value.ToString();
            else
                m_owner.Text = string.Empty;
        }

        protected override void GetData(ref bool Cancel)
        {
            // Only a changed text is stored, so tabbing through a box does not turn an inherited
            // value into an override; a null value counts as the empty text SetData shows.
            if (Convert.ToString(m_data.Value) != m_owner.Text)
            {
                m_data.Value = m_owner.Text;
                UpdateFont();
            }
        }
    }
}
