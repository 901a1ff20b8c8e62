/*
 * A collapsible WinForms panel: a clickable header with an icon and caption, and below it a single
 * child control that is added to the panel on expand and removed on collapse. One flags field,
 * m_state, holds every mode and status bit; the painting, layout, hover and resize code all read
 * it, and the design object receives it when drawing. With AutoSize on, the parent lays the box
 * out through GetPreferredSize, which in turn uses ControlSize to fit the child. When the bottom
 * strip is dragged, the box and its child grow together, and mouse hooks on every nested child
 * keep the header's hover look while the pointer is inside.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Linq;
using System.Windows.Forms;

namespace Evdavik
{
    public class CollapseBox : UserControl
    {
        /// <summary>
        /// Each member is a separate bit, so several states combine in m_state and are tested with
        /// a bitwise AND against zero.
        /// </summary>
        [Flags]
        public enum CollapseBoxState
        {
            none = 0,
            collapsed = 0x0001,
            hover = 0x0002,
            focused = 0x0004,
            resizable = 0x0008,
            wrapText = 0x0010,
            usefullwidth = 0x0020,
            autoheight = 0x0040,
        }

        /// <summary>
        /// The child shown below the header; it sits in Controls only while expanded.
        /// </summary>
        protected Control m_Control;
        /// <summary>
        /// Holds the mode and status bits read by painting, layout and the mouse handlers.
        /// </summary>
        protected CollapseBoxState m_state;
        protected CollapsableDesign m_Design;
        /// <summary>
        /// Header height in pixels, set to 20 in the constructor and used in every header, icon and
        /// size calculation.
        /// </summary>
        protected int m_HeaderHeight;

        public bool Resizable
        {
            get { return (m_state & CollapseBoxState.resizable) != 0; }
            set
            {
                if (value)
                    m_state |= CollapseBoxState.resizable;
                else
                    m_state &= ~CollapseBoxState.resizable;

                // Double buffering goes on and off with resizing, so a box that can be dragged
                // repaints without flicker.
                DoubleBuffered = value;
            }
        }

        public bool AutoHeight
        {
            get { return (m_state & CollapseBoxState.autoheight) != 0; }
            set
            {
                if (value)
                    m_state |= CollapseBoxState.autoheight;
                else
                    m_state &= ~CollapseBoxState.autoheight;
            }
        }

        private System.ComponentModel.IContainer components = null;


        /// <summary>
        /// Starts collapsed, resizable and full-width; the state field is set directly, so
        /// DoubleBuffered is not changed through Resizable here.
        /// </summary>
        public CollapseBox()
        {
            InitializeComponent();
            AutoSize = true;

            m_HeaderHeight = 20;
            m_state = CollapseBoxState.collapsed | CollapseBoxState.resizable | CollapseBoxState.usefullwidth;
            m_Design = new RoundCollapsableDesign();

            Padding = new Padding(3, 1, 3, 5);
            ResizeRedraw = true;
        }

        public CollapsableDesign Designer
        {
            get { return m_Design; }
            set { m_Design = value; }
        }


        internal virtual Rectangle CollapseIconRectangle
        {
            // Icon sits 5 pixels inside the left padding and is centred vertically in the header;
            // with Padding.Top 1 and an icon 10 pixels tall, y = 1 + (20 - 10) / 2 = 6.
            get { return new Rectangle(new Point(Padding.Left + 5, Padding.Top + (m_HeaderHeight - Designer.IconSize.Height) / 2), Designer.IconSize); }
        }


        internal virtual Rectangle HeaderRectangle
        {
            // With the default padding (3, 1, 3, 5) this is x 3, y 1, width Width - 6, height 20.
            get { return new Rectangle(Padding.Left, Padding.Top, Width - Padding.Horizontal, m_HeaderHeight); }
        }


        internal virtual Rectangle BottomLineRectangle
        {
            // A 3-pixel strip near the bottom edge that serves as the drag handle; with default
            // padding (Vertical 6) and Height 100 it starts at y 95.
            get { return new Rectangle(Padding.Left, Height - Padding.Vertical + 1, Width - Padding.Horizontal, 3); }
        }


        protected bool Active
        {
            get { return (m_state & CollapseBoxState.hover) != 0; }
            set
            {
                // Only a real change is acted on, so repeated enter or leave events cause no extra
                // repaint.
                if (value != ((m_state & CollapseBoxState.hover) != 0))
                {
                    // Moving from the box onto a child raises MouseLeave on the box, so hover is
                    // cleared only when the pointer is really outside DisplayRectangle.
                    if (value || !DisplayRectangle.Contains(PointToClient(Cursor.Position)))
                    {
                        if (value)
                            m_state |= CollapseBoxState.hover;
                        else
                            m_state &= ~CollapseBoxState.hover;
                        Invalidate(HeaderRectangle);
                    }
                }
            }
        }


        protected override void OnMouseEnter(EventArgs e)
        {
            base.OnMouseEnter(e);
            Active = true;
        }


        protected override void OnMouseLeave(EventArgs e)
        {
            base.OnMouseLeave(e);
            Active = false;
        }


        /// <summary>
        /// The design object draws the background and icon from the current state bits; the caption
        /// is then drawn in white, starting 3 pixels right of the icon.
        /// </summary>
        protected virtual void PaintHeader(PaintEventArgs e)
        {
            Designer.DrawHeaderRectangle(this, e, m_state);
            Designer.DrawCollapseIcon(CollapseIconRectangle, m_state, e);

            if (Text != "")
            {
                StringFormat SF = new StringFormat();
                SF.LineAlignment = StringAlignment.Center;

                // The wrapText bit chooses between wrapping the caption and keeping it on one
                // line.
                if ((m_state & CollapseBoxState.wrapText) != 0)
                    SF.FormatFlags &= ~StringFormatFlags.NoWrap;
                else
                    SF.FormatFlags |= StringFormatFlags.NoWrap;

                using (Font f = new Font("Arial", 8.25f))
                    e.Graphics.DrawString(Text, f, Brushes.White, new RectangleF(CollapseIconRectangle.Right + 3, HeaderRectangle.Top, HeaderRectangle.Width, HeaderRectangle.Height), SF);
                SF.Dispose();
            }
        }


        protected virtual void PaintFrame(PaintEventArgs e)
        {
            // The frame around the content is drawn only while expanded.
            if (!Collapsed)
                Designer.DrawFrame(this, e, m_state);
        }


        /// <summary>
        /// Empty hook that subclasses override to paint their own content.
        /// </summary>
        protected virtual void PaintContent(PaintEventArgs e)
        { }


        protected override void OnPaint(PaintEventArgs e)
        {
            // Order matters: header first, then the frame, then content, so later layers draw over
            // earlier ones; antialiasing applies to all three.
            base.OnPaint(e);

            e.Graphics.SmoothingMode = SmoothingMode.AntiAlias;
            PaintHeader(e);
            PaintFrame(e);
            PaintContent(e);
        }


        protected override void OnMouseClick(MouseEventArgs e)
        {
            base.OnMouseClick(e);
            // Only a click on the icon toggles, not a click anywhere in the header.
            if (CollapseIconRectangle.Contains(e.Location))
                Toggle();
        }

        public Control ChildControl
        {
            get { return m_Control; }
            // Moves the size subscription from the old child to the new one; the child is not
            // added to Controls here, only on the next expand.
            set
            {
                if (m_Control != null)
                    m_Control.SizeChanged -= m_Control_SizeChanged;

                m_Control = value;

                if (m_Control != null)
                    m_Control.SizeChanged += m_Control_SizeChanged;
            }
        }

        void m_Control_SizeChanged(object sender, EventArgs e)
        {
        }

        public event EventHandler CollapsedChanged;

        public void Toggle()
        {
            // Goes through Collapse, which does the add or remove, rather than flipping the flag
            // alone.
            Collapse(!Collapsed);
        }


        public bool Collapsed
        {
            get{return (m_state & CollapseBoxState.collapsed) != 0;}
            // Private so the flag changes only together with the add or remove in Collapse;
            // CollapsedChanged fires only on a real change.
            private set{
                if (value != Collapsed)
                {
                    if (value)
                        m_state |= CollapseBoxState.collapsed;
                    else
                        m_state &= ~CollapseBoxState.collapsed;
                    if (CollapsedChanged != null)
                        CollapsedChanged(this, EventArgs.Empty);
                }
            }
        }


        /// <summary>
        /// The Collapsed flag changes only when a child control is set; with none, only the icon is
        /// repainted. Parent layout is suspended so the add or remove and the resize are laid out
        /// once.
        /// </summary>
        public void Collapse(bool collapse)
        {
            if (collapse != Collapsed)
            {
                Parent.SuspendLayout();
                if (m_Control != null)
                {
                    if (Collapsed)
                    {
                        // Expanding: the flag and CollapsedChanged come before the child is placed
                        // and added. The child goes just under the header, e.g. left padding 3
                        // plus margin 3 gives x 6, and top 1 + 20 + 3 gives y 24.
                        Collapsed = collapse;
                        
                        m_Control.Location = new Point(Padding.Left + m_Control.Margin.Left, Padding.Top + m_HeaderHeight + m_Control.Margin.Top);
                        m_Control.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
                        // With AutoHeight the child is also anchored at the bottom, so it
                        // stretches as the box height changes.
                        if (AutoHeight)
                            m_Control.Anchor |= AnchorStyles.Bottom;
                            
                        m_Control.Size = ControlSize(Width);
                        Controls.Add(m_Control);
                    }
                    else
                    {
                        Collapsed = collapse;
                        Controls.Remove(m_Control);
                        // Collapsing leaves only the header plus vertical padding: 20 + 6 = 26 by
                        // default.
                        Height = m_HeaderHeight + Padding.Vertical;
                    }
                }
                Invalidate(CollapseIconRectangle);
                Parent.ResumeLayout();
            }

        }


        /// <summary>
        /// Fits the child into the width left after its margin and the box padding; with width 200,
        /// margins 3 + 3 and padding 3 + 3, that leaves 188.
        /// </summary>
        protected Size ControlSize(int proposedWidth)
        {
            Size Proposed = new Size(proposedWidth - m_Control.Margin.Horizontal - Padding.Horizontal, MaximumSize.Height);
            // A zero maximum height or AutoHeight means no height limit, so 10000 is passed to the
            // child as a large bound.
            if (Proposed.Height == 0 || AutoHeight)
                Proposed.Height = 10000;

            Size Rec = m_Control.GetPreferredSize(Proposed);
            // An empty preferred size falls back to the child's current size, with the width
            // capped at the room available.
            if (Rec.IsEmpty)
                Rec = new Size(Math.Min(Proposed.Width, m_Control.Width), m_Control.Height);
            else
                Rec.Width = Math.Min(Proposed.Width, Rec.Width);

            // In full-width mode the child takes the whole 188 from the example, unless its own
            // positive MaximumSize.Width is smaller.
            if ((m_state & CollapseBoxState.usefullwidth) != 0)
            {
                Rec.Width = proposedWidth - m_Control.Margin.Horizontal - Padding.Horizontal;

                if (m_Control.MaximumSize.Width > 0 && m_Control.MaximumSize.Width < Rec.Width)
                    Rec.Width = m_Control.MaximumSize.Width;
            }

            return Rec;
        }


        /// <summary>
        /// The width is always taken as proposed; only the height depends on state. Expanded with a
        /// 100-pixel child and 3-pixel margins: 20 + 6 + 100 + 6 = 132.
        /// </summary>
        public override Size GetPreferredSize(Size ProposedSize)
        {
            if (Collapsed || m_Control == null)
                return new Size(ProposedSize.Width, m_HeaderHeight + Padding.Vertical);
            else if (AutoHeight)
            {
                Size s = ControlSize(ProposedSize.Width);
                return new Size(ProposedSize.Width, m_HeaderHeight + Padding.Vertical + s.Height + m_Control.Margin.Vertical);
            }
            else
                return new Size(ProposedSize.Width, m_HeaderHeight + Padding.Vertical + m_Control.Height + m_Control.Margin.Vertical);
        }


        /// <summary>
        /// The last pointer position that was applied during a drag, and whether a drag is running.
        /// </summary>
        Point m_dragLast;
        bool m_dragging;

        /// <summary>
        /// A drag starts only on the bottom strip, when the box is resizable and has a child;
        /// capturing the mouse keeps events coming when the pointer leaves the box.
        /// </summary>
        void CollapsableControl_MouseDown(object sender, MouseEventArgs e)
        {
            if ((m_state & CollapseBoxState.resizable) != 0)
            {
                if (BottomLineRectangle.Contains(e.Location) && m_Control != null)
                {
                    Capture = true;
                    m_dragLast = e.Location;
                    m_dragging = true;
                }
            }
        }


        void CollapsableControl_MouseMove(object sender, MouseEventArgs e)
        {
            if ((m_state & CollapseBoxState.resizable) != 0)
            {
                // Without a drag, the cursor only shows a split cursor over the bottom strip.
                if (!Capture)
                    Cursor = BottomLineRectangle.Contains(e.Location) ? Cursors.HSplit : Cursors.Default;
                else if (m_dragging && m_Control != null)
                {
                    if (e.Y != m_dragLast.Y)
                    {
                        // New child height = current height + vertical movement; dragging 10
                        // pixels down from 100 gives 110, and the box grows by the same 10.
                        int ChildHeight = m_Control.Height + e.Y - m_dragLast.Y;
                        // A maximum of 0 means no upper limit. m_dragLast moves only when a step
                        // is accepted, so a refused move counts from the last accepted point.
                        if ((ChildHeight >= m_Control.MinimumSize.Height) && (ChildHeight <= m_Control.MaximumSize.Height || m_Control.MaximumSize.Height == 0))
                        {
                            m_Control.Height = ChildHeight;
                            Height = Height + e.Y - m_dragLast.Y;
                            m_dragLast = e.Location;
                            Invalidate(false);
                        }
                    }
                }
            }
        }


        void CollapsableControl_MouseUp(object sender, MouseEventArgs e)
        {
            if ((m_state & CollapseBoxState.resizable) != 0)
            {
                // Releasing the button ends the drag and restores the cursor.
                if (Capture)
                {
                    Capture = false;
                    m_dragging = false;
                    Cursor = Cursors.Default;
                }
            }
        }

        protected override void OnControlAdded(ControlEventArgs e)
        {
            base.OnControlAdded(e);
            AddChildControl(e.Control);
        }

        protected override void OnControlRemoved(ControlEventArgs e)
        {
            base.OnControlRemoved(e);
            RemoveChildControl(e.Control);
        }

        /// <summary>
        /// Subscribes recursively to the whole subtree, and to later additions, so hover over any
        /// nested child keeps the header active.
        /// </summary>
        private void AddChildControl(Control c)
        {
            c.ControlAdded += OnChildControlAdded;
            c.ControlRemoved += OnChildControlRemoved;
            c.MouseEnter += OnChildMouseEnter;
            c.MouseLeave += OnChildMouseLeave;

            foreach (Control child in c.Controls)
                AddChildControl(child);
        }

        /// <summary>
        /// Mirror of AddChildControl, so removed subtrees no longer call back into this box.
        /// </summary>
        private void RemoveChildControl(Control c)
        {
            c.ControlAdded -= OnChildControlAdded;
            c.ControlRemoved -= OnChildControlRemoved;
            c.MouseEnter -= OnChildMouseEnter;
            c.MouseLeave -= OnChildMouseLeave;

            foreach (Control child in c.Controls)
                RemoveChildControl(child);
        }

        private void OnChildControlAdded(object sender, ControlEventArgs e)
        {
            AddChildControl(e.Control);
        }

        private void OnChildControlRemoved(object sender, ControlEventArgs e)
        {
            RemoveChildControl(e.Control);
        }

        private void OnChildMouseEnter(object sender, EventArgs e)
        {
            Active = true;
        }

        private void OnChildMouseLeave(object sender, EventArgs e)
        {
            Active = false;
        }

        protected override void OnEnter(EventArgs e)
        {
            base.OnEnter(e);

            // The focused bit changes only the header's look, so only the header area is
            // repainted.
            m_state |= CollapseBoxState.focused;
            Invalidate(HeaderRectangle);
        }

        protected override void OnLeave(EventArgs e)
        {
            base.OnLeave(e);

            m_state &= ~CollapseBoxState.focused;
            Invalidate(HeaderRectangle);
        }

        public override string Text
        {
            get
            {
                return base.Text;
            }
            set
            {
                base.Text = value;
                // The caption is drawn in the header, so a new text repaints only that area.
                Invalidate(HeaderRectangle);
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Designer setup; it also attaches the three mouse handlers that run the bottom-strip
        /// resize.
        /// </summary>
        private void InitializeComponent()
        {
            this.SuspendLayout();
            // CollapsableControl
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.Transparent;
            this.Name = "CollapsableControl";
            this.Size = new System.Drawing.Size(156, 150);
            this.MouseDown += new System.Windows.Forms.MouseEventHandler(this.CollapsableControl_MouseDown);
            this.MouseMove += new System.Windows.Forms.MouseEventHandler(this.CollapsableControl_MouseMove);
            this.MouseUp += new System.Windows.Forms.MouseEventHandler(this.CollapsableControl_MouseUp);
            this.ResumeLayout(false);

        }
    }
}
