/*
 * Ties a RadioCollection<T> to a style entry whose value is the collection's check of type T. The
 * styler turns off AutoCheck on the buttons and checks them itself, so it controls when the style
 * value changes. Only the first button carries the red marker, and a click inside the marker opens
 * the menu instead of changing the selection. Labels turn italic while the value is inherited.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using System.Linq;
using BaseCtrl = Evdavik.BaseCtrl;


namespace Evdavik.Styles
{
    public class RadioCollectionStyler<T> : BaseStyler
    {
        protected BaseCtrl.RadioCollection<T> m_owner;
        
        /// <summary>
        /// Only the buttons present at construction are hooked.
        /// </summary>
        public RadioCollectionStyler(BaseCtrl.RadioCollection<T> owner) 
        {
            m_owner = owner;
            if (m_owner.Buttons.Count != 0)
            {
                foreach (RadioButton item in m_owner.Buttons)
                {
                    item.AutoCheck = false;
                    item.Paint += button_Paint;
                    item.MouseClick += button_MouseClick;
                }
            }
        }

              
        /// <summary>
        /// InfoRegion is measured from the first button's width, so the marker is painted on that
        /// button alone.
        /// </summary>
        void button_Paint(object sender, PaintEventArgs e)
        {
            if (sender.Equals(m_owner.Buttons.First()))
                using (Region r = InfoRegion)
                    e.Graphics.FillRegion(Brushes.Red, r);
        }

        /// <summary>
        /// A click outside the marker checks only the clicked button. The collection's check is
        /// then stored as the style value, which clears inherited, and the font is refreshed.
        /// </summary>
        void button_MouseClick(object sender, MouseEventArgs e)
        {
            using (Region r = InfoRegion)
            if (r.IsVisible(e.Location))
            {
                // Mono's RadioButton toggles itself on a click even with AutoCheck off, so the
                // buttons are set back to the shown value.
                SetData(m_data.Value);
                ContextMenu m = MyContextMenu;
                m.MenuItems["SetDefaultValue"].Enabled = !m_data.stylevalue.inherited;
                m.Show((Control)sender, new Point(m_owner.Buttons.First().Size.Width, 0));
            }
            else 
            {
                foreach (RadioButton item in m_owner.Buttons)
                    item.Checked = item.Equals(sender);
                m_data.Value = m_owner.check;
                UpdateFont();
            }
        }

        /// <summary>
        /// Measured on the first button, so Buttons must hold at least one button, or First throws.
        /// </summary>
        protected override Region InfoRegion
        {
            get
            {
                List<Point> list = new List<Point>();
                list.Add(new Point(m_owner.Buttons.First().Width - 7, 0));
                list.Add(new Point(m_owner.Buttons.First().Width, 0));
                list.Add(new Point(m_owner.Buttons.First().Width, 7));
                using (System.Drawing.Drawing2D.GraphicsPath path = new System.Drawing.Drawing2D.GraphicsPath())
                {
                    path.AddPolygon(list.ToArray());
                    return new Region(path);
                }
            }
        }

        protected override Point MenuLocation
        {
            get { return new Point(m_owner.Buttons.First().Size.Width, 0); }
        }

        /// <summary>
        /// A new Font is created only for buttons whose style differs, so repeated calls do not
        /// replace fonts that already match.
        /// </summary>
        protected override void UpdateFont()
        {
            FontStyle fs = m_data.stylevalue.inherited ? FontStyle.Italic: FontStyle.Regular;
            foreach (RadioButton item in m_owner.Buttons)
            {
                if (item.Font.Style != fs)
                    item.Font = new Font(item.Font, fs);
            }
        }

        /// <summary>
        /// Both empty, since clicks are handled per button in button_MouseClick.
        /// </summary>
        protected override void OnMouseClick(object sender, MouseEventArgs e) { }

        protected override void OnMouseMove(object sender, MouseEventArgs e)
        {
        }

        protected override void ShowContextMenu(Point location)
        {
            MyContextMenu.Show(m_owner.Buttons.First(), location);
        }

        /// <summary>
        /// A non-null value must be a T, or the cast throws. Null sets default(T).
        /// </summary>
        protected override void SetData(object value)
        {
            if (value != null)
                m_owner.check = (T)value;
            else
                m_owner.check = default(T);
        }

        /// <summary>
        /// Calls Equals on the stored value, so that value must not be null.
        /// </summary>
        protected override void GetData(ref bool Cancel)
        {
            if (!m_data.Value.Equals(m_owner.check))
            {
                m_data.Value = m_owner.check;
                UpdateFont();
            }
        }
    }
}
