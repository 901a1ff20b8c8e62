/*
 * Ties a CheckBox to a Boolean style entry. The constructor hooks painting, so the red corner
 * marker is drawn, and Validating, so the checked state is written back through GetData. A click
 * inside the marker opens the style menu and leaves the check state unchanged.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Evdavik.Styles;
using System.Drawing;

namespace Evdavik.Styles
{
    public class CheckBoxStyler : ControlStyler
    {
        /// <summary>
        /// Any other control type is rejected, so the later casts to CheckBox cannot yield null.
        /// </summary>
        public CheckBoxStyler(Control owner) : base(owner) 
        {
            if(!(owner is CheckBox))
                throw new InvalidOperationException("owner of CheckBoxStyler is no Checkbox");
            owner.Paint += OnPaint;
            owner.Validating += delegate { bool cancel = false; GetData(ref cancel); };
        }

        /// <summary>
        /// Returns a 7-pixel triangle in the top-right corner. For a control 100 wide its points
        /// are (93,0), (100,0) and (100,7). The Region is built before the path is disposed, and
        /// the caller disposes the Region.
        /// </summary>
        protected override Region InfoRegion
        {
            get 
            {
                List<Point> list = new List<Point>();
                list.Add(new Point(m_owner.Width - 7, 0));
                list.Add(new Point(m_owner.Width, 0));
                list.Add(new Point(m_owner.Width, 7));
                using (System.Drawing.Drawing2D.GraphicsPath path = new System.Drawing.Drawing2D.GraphicsPath())
                {
                    path.AddPolygon(list.ToArray());
                    return new Region(path);
                }
            }
        }

        /// <summary>
        /// The value is applied only when the stored value is a Boolean.
        /// </summary>
        protected override void SetData(object value)
        {
            if (m_data.Value.GetType() == typeof(Boolean))
                (m_owner as CheckBox).Checked = (bool)value;
        }
        /// <summary>
        /// Writes back only on a change. The StyleData setter stores the value in the style class
        /// and clears inherited, and UpdateFont then shows that.
        /// </summary>
        protected override void GetData(ref bool Cancel)
        {
            if ((bool)m_data.Value != (m_owner as CheckBox).Checked)
            {
                m_data.Value = (m_owner as CheckBox).Checked;
                UpdateFont();
            }
        }


        protected override Point MenuLocation
        {
            get { return new Point(m_owner.Width, 0); }
        }

        /// <summary>
        /// Within the marker, Checked is flipped to reverse the toggle the same click produced. The
        /// reset item is enabled only for a locally set value.
        /// </summary>
        protected override void OnMouseClick(object sender, MouseEventArgs e)
        {
            using (Region r = InfoRegion)
            if (r.IsVisible(e.Location))
            {
                (m_owner as CheckBox).Checked = !(m_owner as CheckBox).Checked;
                ContextMenu m = MyContextMenu;
                m.MenuItems["SetDefaultValue"].Enabled = !m_data.stylevalue.inherited;
                m.Show(m_owner, MenuLocation);
            }
        }
    }
}
