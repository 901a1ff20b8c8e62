/*
 * Ties a StyledComboBox to a style entry. A committed selection is written straight into the
 * StyleData, and Validating syncs the value again through GetData. StyledComboBox repeats painting
 * as an InternalPaint event after the native paint, which lets the red marker be drawn over the
 * box. The marker's menu is opened from MouseUp.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.ComponentModel;
using System.Drawing;

namespace Evdavik.Styles
{
    public class ComboBoxStyler : ControlStyler
    {
        /// <summary>
        /// m_owner is set by the base constructor, so the type check runs on the control that was
        /// passed in.
        /// </summary>
        public ComboBoxStyler(Control owner) : base(owner)
        {
            if(!(m_owner is StyledComboBox))
                throw new InvalidOperationException("Owner is no StyledComboBox");
            owner.Validating += new CancelEventHandler(owner_Validating);
            (owner as StyledComboBox).SelectionChangeCommitted += new EventHandler(ComboBoxStyler_SelectionChangeCommitted);
            (m_owner as StyledComboBox).InternalPaint += OnPaint;
            // Mono's ComboBox raises no MouseClick, so the red corner's menu opens on MouseUp,
            // which Mono and .NET both raise; MouseClick is unhooked so .NET opens it only once.
            owner.MouseClick -= OnMouseClick;
            owner.MouseUp += OnMouseClick;
        }

        /// <summary>
        /// inherited is cleared both before and after Value is set. If SelectedItem is null, the
        /// setter marks the entry inherited, and the second assignment clears that flag again.
        /// </summary>
        void ComboBoxStyler_SelectionChangeCommitted(object sender, EventArgs e)
        {
            m_data.stylevalue.inherited = false;
            m_data.Value = (m_owner as StyledComboBox).SelectedItem;
            m_data.stylevalue.inherited = false;
        }

        /// <summary>
        /// Cancel goes through a local variable because a property cannot be passed by ref;
        /// whatever GetData decides is copied back.
        /// </summary>
        void owner_Validating(object sender, CancelEventArgs e)
        {
            bool cancel = e.Cancel;
            GetData(ref cancel);
            e.Cancel = cancel;
        }

        /// <summary>
        /// The triangle sits 16 pixels left of the right edge. For a width of 120 its points are
        /// (97,0), (104,0) and (104,7).
        /// </summary>
        protected override Region InfoRegion
        {
            get 
            {
                List<Point> list = new List<Point>();
                list.Add(new Point(m_owner.Width - 23, 0));
                list.Add(new Point(m_owner.Width - 16, 0));
                list.Add(new Point(m_owner.Width - 16, 7));
                System.Drawing.Drawing2D.GraphicsPath path = new System.Drawing.Drawing2D.GraphicsPath();
                path.AddPolygon(list.ToArray());
                return new Region(path);
            }
        }

        protected override  Point MenuLocation
        {
            get { return new Point(m_owner.Width, 0); }
        }


        protected override void OnMouseClick(object sender, MouseEventArgs e)
        {
            if (InfoRegion.IsVisible(e.Location))
                MyContextMenu.Show(m_owner, MenuLocation);
        }
        /// <summary>
        /// A null value selects index 0, which requires the list to hold at least one item.
        /// </summary>
        protected override void SetData(object value)
        {
            if (value != null)
                (m_owner as StyledComboBox).SelectedItem = value;
            else
                (m_owner as StyledComboBox).SelectedIndex = 0;
        }
        /// <summary>
        /// Never sets Cancel, so validation always proceeds.
        /// </summary>
        protected override void GetData(ref bool Cancel)
        {
            // Value comparison: an equal but different boxed object is no change.
            if (!Equals(m_data.Value, (m_owner as StyledComboBox).SelectedItem))
            {
                m_data.Value = (m_owner as StyledComboBox).SelectedItem;
                UpdateFont();
            }

        }
    }

    /// <summary>
    /// ComboBox whose paint-related messages are followed by an InternalPaint event, so extra
    /// drawing lands on top of the native drawing.
    /// </summary>
    public class StyledComboBox : ComboBox
    {
        public event PaintEventHandler InternalPaint;

        /// <summary>
        /// In design mode every message goes straight to base.WndProc. Otherwise a paint,
        /// non-client paint or erase message is first handled by DefWndProc and base.WndProc, and
        /// then InternalPaint is raised if it has subscribers.
        /// </summary>
        protected override void WndProc(ref System.Windows.Forms.Message m) {
            if(!DesignMode) {
                //WM_PAINT oder WM_NCPAINT oder WM_ERASEBKGND
                if(m.Msg == (int)ApiMessages.WM_PAINT || m.Msg == (int)ApiMessages.WM_NCPAINT || m.Msg == (int)ApiMessages.WM_ERASEBKGND) {
                    DefWndProc(ref m);
                    base.WndProc(ref m);

                    if(InternalPaint != null) {
                        // The Graphics is disposed once the handlers return, so handlers must not
                        // keep it.
                        Graphics g = CreateGraphics();
                        InternalPaint(this, new PaintEventArgs(g, Bounds));
                        g.Dispose();
                        return;
                    }
                }
            }
            base.WndProc(ref m);   
        }

    }
}
