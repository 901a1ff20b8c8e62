/*
 * Serves as the abstract base for editors that tie one on-screen control to one entry of a style,
 * held in a StyleData. SetStyle must be called before anything that reads m_data. It subscribes to
 * the style class's StyleChanged event, then asks the subclass to refresh the font and show the
 * value through UpdateFont and SetData. The shared context menu can reset the entry, clear the
 * same entry on every descendant of the owning styled object, and, for a locally set value, list
 * the values AllValues reports. Subclasses supply the marker region, which OnPaint fills red, and
 * decide how clicks there open the menu.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using Evdavik.Styles;

namespace Evdavik.Styles
{
    public abstract class BaseStyler
    {
        #region abstract - Methods overwritten by Implemetations

        /// <summary>
        /// Null until SetStyle runs. The menu, the event handler and the reset handlers all
        /// dereference it.
        /// </summary>
        protected StyleData m_data;
        protected abstract void UpdateFont();
        protected abstract void ShowContextMenu(Point location);
        protected abstract void GetData(ref bool Cancel);
        protected abstract void SetData(object value);

        protected abstract Region InfoRegion { get; }
        protected abstract Point MenuLocation { get; }

        protected abstract void OnMouseMove(object sender, MouseEventArgs e);
        protected abstract void OnMouseClick(object sender, MouseEventArgs e);
        #endregion

        public BaseStyler() { }
        #region Protected - Internal Logic

        /// <summary>
        /// A new menu is built on every read, so enabling or disabling items affects only that
        /// instance. Item names let callers look items up by key, for example "SetDefaultValue".
        /// The third item is added only when the value is set locally. It takes its text from the
        /// first entry of AllValues, so that list must hold at least one entry, and the remaining
        /// entries become its sub-items.
        /// </summary>
        protected ContextMenu MyContextMenu
        {
            get
            {
                ContextMenu result = new ContextMenu();
                result.MenuItems.Clear();
                MenuItem item = new MenuItem();
                item.Name = "SetDefaultValue";
                item.Text = "auf standard zurücksetzen";
                item.Click += SetDefaultValue;
                result.MenuItems.Add(item);
                item = new MenuItem();
                item.Name = "InheritValue";
                item.Text = "untergeordnete Styles löschen";
                item.Click += InheritValue;
                result.MenuItems.Add(item);
                if (!m_data.stylevalue.inherited)
                {
                    item = new MenuItem();
                    item.Name = "DefaultSettings";
                    List<IStyleClass> list = m_data.AllValues();
                    item.Text = String.Format("{0} : \"{1}\" ", list[0].Label, list[0].GetValue(m_data.style).Value);
                    for (int i = 1; i < list.Count; i++)
                    {
                        MenuItem sitem = new MenuItem();
                        sitem.Text = String.Format("{0} : \"{1}\" ", list[i].Label, list[i].GetValue(m_data.style).Value);
                        item.MenuItems.Add(sitem);
                    }
                    result.MenuItems.Add(item);
                }
                return result;
            }
        }

        /// <summary>
        /// The handler is removed from the previous style class before m_data is replaced, so the
        /// old class stops calling back. The font is refreshed before the value is pushed to the
        /// control.
        /// </summary>
        public virtual void SetStyle(StyleData sd)
        {
            if (sd == null)
                throw new ArgumentNullException("SetStyle.sd");
            if (m_data != null)
                m_data.styleclass.StyleChanged -= styleclass_StyleChanged;
            m_data = sd;
            m_data.styleclass.StyleChanged += styleclass_StyleChanged;
            UpdateFont();
            SetData(m_data.Value);
        }

        /// <summary>
        /// Reacts only when the changed style has the same key as the one edited here. It copies
        /// the inherited flag and the value from GetExtendedValue into the shared StyleValue, then
        /// redraws the font and the value.
        /// </summary>
        void styleclass_StyleChanged(IStyleClass sender, Style style)
        {
            if (style.key == m_data.style.key)
            {
                StyleValue sv = sender.GetExtendedValue(style);
                m_data.stylevalue.inherited = sv.inherited;
                m_data.stylevalue.Value = sv.Value;
                UpdateFont();
                SetData(m_data.Value);
            }
        }

        /// <summary>
        /// Assigning null to the indexer removes the local entry, and the entry is then marked
        /// inherited. Only the font is refreshed here; the displayed value is updated later, when
        /// StyleChanged fires for this key.
        /// </summary>
        private void SetDefaultValue(object sender, EventArgs e)
        {
            m_data.styleclass[m_data.style] = null;
            m_data.stylevalue.inherited = true;
            UpdateFont();
        }

        /// <summary>
        /// Starts at the owner of the style class, so the owner's own entry is kept and only its
        /// descendants are cleared.
        /// </summary>
        protected void InheritValue(object sender, EventArgs e)
        {
            InheritValueRecursiv(m_data.styleclass.Owner);
        }

        /// <summary>
        /// Walks the tree depth-first. A null child list ends that branch, and each child's entry
        /// for this style is cleared before the walk descends into that child.
        /// </summary>
        protected void InheritValueRecursiv(IStyledObject parent)
        {
            IEnumerable<IStyledObject> childs = parent.GetChilds();
            if (childs == null) return;
            foreach (IStyledObject child in childs)
            {
                child.GetStyle()[m_data.style] = null;
                InheritValueRecursiv(child);
            }
        }
        #endregion

        protected virtual Cursor DefaultCursor { get { return Cursors.Default; } }

        /// <summary>
        /// Fills the region freshly created by InfoRegion; subclasses attach this method to the
        /// control's paint event.
        /// </summary>
        protected void OnPaint(object sender, PaintEventArgs e) {
            e.Graphics.FillRegion(Brushes.Red, InfoRegion);
        }
    }
}
