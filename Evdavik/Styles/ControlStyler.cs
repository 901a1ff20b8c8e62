/*
 * Binds an editable control to one style entry (StyleData), so the control shows that entry's
 * value and user edits write back to it. SetStyle attaches the entry and subscribes to its style
 * class's StyleChanged event. Subclasses render the value in SetData and read it back in GetData.
 * Italic text marks an inherited value. A small region painted red by OnPaint gives an arrow
 * cursor and, through subclasses, a menu to reset the value or clear it on child objects. SetStyle
 * must run before the menu or font code is used, because both read m_data without a null check.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using System.Collections.Generic;
using Evdavik.GlobalRes;

namespace Evdavik.Styles
{
    /// <summary>
    /// Ein Style-Control wird erzeugt und ein Style-Eintrag wird dort zugeordnet.
    /// Wird das Control editiert steuert es den Wert.
    /// Es kann Styles steuern die vom aktuellen Control und auch von Unter-Styles genutzt werden.
    /// </summary>
    public abstract class ControlStyler
    {
        protected StyleData m_data;
        protected Control m_owner;

        /// <summary>
        /// Subclasses set Cancel to true to reject the control's current text, and the stored value
        /// then stays unchanged.
        /// </summary>
        protected abstract void GetData(ref bool Cancel);
        protected abstract void SetData(object value);

        protected abstract Region InfoRegion { get; }
        protected abstract System.Drawing.Point MenuLocation { get; }

        protected abstract void OnMouseClick(object sender, System.Windows.Forms.MouseEventArgs e);

        public ControlStyler(Control owner)
        {
            if (owner == null)
                throw new ArgumentNullException("ControlStyler.Owner");

            m_owner = owner;
            m_owner.MouseMove += new MouseEventHandler(OnMouseMove);
            owner.MouseClick += new MouseEventHandler(OnMouseClick);
        }

        protected ContextMenu MyContextMenu
        {
            get
            {
                // A new menu is built on every read, so its entries always reflect the current
                // inherited flag and values.
                ContextMenu menu = new ContextMenu();
                menu.MenuItems.Clear();
                MenuItem subset, child;


                subset = new MenuItem();

                subset.Name = "SetDefaultValue";
                subset.Text = "auf standard zurücksetzen";
                subset.Click += new EventHandler(SetDefaultValue);
                menu.MenuItems.Add(subset);


                subset = new MenuItem();
                subset.Name = "InheritValue";
                subset.Text = "untergeordnete Styles löschen";
                subset.Click += new EventHandler(InheritValue);
                menu.MenuItems.Add(subset);


                // The values submenu is added only for a non-inherited value. values[0] is read
                // unconditionally, so AllValues must return at least one entry. The first entry
                // becomes the item's own text and the rest become its children, so three values
                // give one item with two sub-items.
                if (!m_data.stylevalue.inherited)
                {
                    subset = new MenuItem();
                    subset.Name = "DefaultSettings";

                    List<IStyleClass> values = m_data.AllValues();
                    subset.Text = string.Format("{0} : \"{1}\" ", values[0].Label, values[0].GetValue(m_data.style).Value);

                    for (int i = 1; i < values.Count; i++)
                    {
                        child = new MenuItem();
                        child.Text = string.Format("{0} : \"{1}\" ", values[i].Label, values[i].GetValue(m_data.style).Value);
                        subset.MenuItems.Add(child);
                    }

                    menu.MenuItems.Add(subset);
                }

                return menu;
            }
        }

        public virtual void SetStyle(StyleData sd)
        {
            if (sd == null)
                throw new ArgumentNullException("SetStyle.sd");

            // Detaching from the previous style class first stops its events from still driving
            // this control. It also prevents a double subscription when the same entry is set
            // twice.
            if (m_data != null)
                m_data.styleclass.StyleChanged -= styleclass_StyleChanged;

            m_data = sd;
            m_data.styleclass.StyleChanged += new StyleChangedHandler(styleclass_StyleChanged);

            UpdateFont();
            SetData(m_data.Value);
        }

        void styleclass_StyleChanged(IStyleClass sender, Style style)
        {
            // StyleChanged reports changes to any style, so only the key of this control's entry
            // triggers a refresh.
            if (style.key == m_data.style.key)
            {
                StyleValue sv = sender.GetExtendedValue(style);
                m_data.stylevalue.inherited = sv.inherited;
                m_data.stylevalue.Value = sv.Value;

                UpdateFont();
                SetData(m_data.Value);
            }
        }

        protected virtual void UpdateFont()
        {
            // The font is rebuilt only when its style differs, so repeated calls with an unchanged
            // inherited flag allocate no new Font.
            FontStyle fs = m_data.stylevalue.inherited == true ? FontStyle.Italic : FontStyle.Regular;
            if (m_owner.Font.Style != fs)
                m_owner.Font = new Font(m_owner.Font, fs);
        }

        private void SetDefaultValue(object sender, System.EventArgs e)
        {
            // The entry is cleared through the style class indexer. The text is not rewritten
            // here, so it changes only if that indexer raises StyleChanged for this key.
            m_data.styleclass[m_data.style] = null;
            m_data.stylevalue.inherited = true;
            UpdateFont();
        }

        protected void InheritValue(object sender, System.EventArgs e)
        {
            // Recursion starts at the owner's children, so the owner keeps its own value while
            // every descendant, at any depth, loses its override for this style.
            InheritValueRecursiv(m_data.styleclass.Owner);
        }

        protected void InheritValueRecursiv(IStyledObject parent)
        {
            IEnumerable<IStyledObject> childs = parent.GetChilds();
            if (childs == null)
                return;

            foreach (IStyledObject child in childs)
            {
                child.GetStyle()[m_data.style] = null;
                InheritValueRecursiv(child);
            }
        }
        private void ShowContextMenu(Point location)
        {
            MyContextMenu.Show(m_owner, location);
        }

        protected virtual Cursor DefaultCursor => Cursors.Default;

        protected void OnMouseMove(object sender, System.Windows.Forms.MouseEventArgs e)
        {
            // InfoRegion builds a new Region on each read, so it is disposed after the hit test.
            // Inside it the cursor becomes an arrow, elsewhere the subclass's DefaultCursor.
            using (Region r = InfoRegion)
            if (r.IsVisible(e.Location))
                m_owner.Cursor = Cursors.Arrow;
            else
                m_owner.Cursor = DefaultCursor;
        }


        /// <summary>
        /// Zeichnen des roten Dreiecks im Bereich rechts oben im Text-Box
        /// </summary>
        protected void OnPaint(object sender, PaintEventArgs e)
        {
            using (Region r = InfoRegion)
                e.Graphics.FillRegion(Brushes.Red, r);
        }

    }
}
