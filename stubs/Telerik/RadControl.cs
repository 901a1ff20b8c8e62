// Stand-in for Telerik UI for WinForms, written for this project: RadControl, the WinForms control
// that hosts a tree of RadElements under its RootElement. It lays the tree out over its client
// area, paints it, places the WinForms controls some elements host (text boxes) over their
// elements, and sends keys to the focused element. ISupportInitialize holds layout back between
// BeginInit and EndInit as the designer files expect.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Telerik.WinControls.Paint;

namespace Telerik.WinControls
{
    /// <summary>An element that shows a WinForms control over its bounds.</summary>
    internal interface IControlHostElement
    {
        Control HostedControl { get; }
    }

    public class RadControl : Control, ISupportInitialize
    {
        int initCount;
        bool layoutPending = true;
        RadElement focusedElement;

        public RadControl()
        {
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.UserPaint |
                     ControlStyles.ResizeRedraw | ControlStyles.SupportsTransparentBackColor | ControlStyles.Selectable, true);
            RootElement = new RootRadElement(this);
            CreateChildItems(RootElement);
        }

        public RootRadElement RootElement { get; }

        /// <summary>Fills the root with the control's own elements; called once from the constructor.</summary>
        protected virtual void CreateChildItems(RadElement parent)
        {
        }

        public RadElement GetChildAt(int index) => RootElement.Children[index];

        public virtual void BeginInit()
        {
            initCount++;
        }

        public virtual void EndInit()
        {
            if (initCount > 0) initCount--;
            if (initCount == 0) RequestLayout();
        }

        internal void RequestLayout()
        {
            layoutPending = true;
            if (initCount == 0 && IsHandleCreated) BeginInvokeLayout();
            Invalidate();
        }

        bool layoutQueued;
        void BeginInvokeLayout()
        {
            if (layoutQueued) return;
            layoutQueued = true;
            try
            {
                BeginInvoke((MethodInvoker)delegate
                {
                    layoutQueued = false;
                    if (layoutPending) DoElementLayout();
                });
            }
            catch (InvalidOperationException)
            {
                layoutQueued = false;
            }
        }

        /// <summary>Measures and arranges the element tree over the client area now.</summary>
        internal void DoElementLayout()
        {
            layoutPending = false;
            Size s = ElementAreaSize;
            RootElement.Measure(new SizeF(s.Width, s.Height));
            RootElement.Arrange(new RectangleF(0, 0, s.Width, s.Height));
            SyncHostedControls();
            Invalidate();
        }

        /// <summary>The room the element tree is laid out in.</summary>
        protected virtual Size ElementAreaSize => ClientSize;

        internal void SyncHostedControls()
        {
            Sync(RootElement);
        }

        void Sync(RadElement e)
        {
            if (e is IControlHostElement h && h.HostedControl != null)
            {
                Control c = h.HostedControl;
                if (c.Parent != this) Controls.Add(c);
                Rectangle r = e.ControlBoundingRectangle;
                if (c.Bounds != r) c.Bounds = r;
                c.Visible = e.IsVisibleInTree && r.Width > 0 && r.Height > 0;
            }
            foreach (RadElement child in e.Children)
                Sync(child);
        }

        protected override void OnLayout(LayoutEventArgs levent)
        {
            base.OnLayout(levent);
            if (initCount == 0) DoElementLayout();
        }

        protected override void OnHandleCreated(EventArgs e)
        {
            base.OnHandleCreated(e);
            if (layoutPending && initCount == 0) DoElementLayout();
        }

        bool updateQueued, painting;

        /// <summary>
        /// Mono leaves some invalidated child controls unpainted (an editor shown over a grid
        /// cell); a queued Update paints them.
        /// </summary>
        protected override void OnInvalidated(InvalidateEventArgs e)
        {
            base.OnInvalidated(e);
            if (updateQueued || painting || !IsHandleCreated) return;
            updateQueued = true;
            BeginInvoke((MethodInvoker)delegate
            {
                updateQueued = false;
                if (!IsDisposed) Update();
            });
        }

        /// <summary>A control shown after its handle exists is painted once it is on screen.</summary>
        protected override void OnVisibleChanged(EventArgs e)
        {
            base.OnVisibleChanged(e);
            if (Visible && IsHandleCreated)
                BeginInvoke((MethodInvoker)delegate { if (!IsDisposed) Invalidate(true); });
        }

        protected override void OnFontChanged(EventArgs e)
        {
            base.OnFontChanged(e);
            RequestLayout();
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            if (layoutPending && initCount == 0) DoElementLayout();
            base.OnPaint(e);
            var g = new RadGdiGraphics(e.Graphics);
            painting = true;
            try
            {
                foreach (RadElement child in RootElement.Children)
                    child.Paint(g);
            }
            finally
            {
                painting = false;
            }
        }

        #region focus and keys

        internal void FocusElement(RadElement element)
        {
            focusedElement = element;
            if (element is IControlHostElement h && h.HostedControl != null && h.HostedControl.Parent == this)
                h.HostedControl.Focus();
            else if (CanFocus)
                Focus();
        }

        internal void FocusElementOnly(RadElement element)
        {
            focusedElement = element;
        }

        protected override bool IsInputKey(Keys keyData)
        {
            switch (keyData & Keys.KeyCode)
            {
                case Keys.Up:
                case Keys.Down:
                case Keys.Left:
                case Keys.Right:
                case Keys.Return:
                case Keys.Escape:
                    return true;
            }
            return base.IsInputKey(keyData);
        }

        protected override void OnKeyDown(KeyEventArgs e)
        {
            base.OnKeyDown(e);
            if (!e.Handled) focusedElement?.CallKeyDown(e);
            if (!e.Handled) OnUnhandledKeyDown(e);
        }

        protected override void OnKeyPress(KeyPressEventArgs e)
        {
            base.OnKeyPress(e);
            if (!e.Handled) focusedElement?.CallKeyPress(e);
        }

        /// <summary>A key that the focused element left unhandled (also from hosted text boxes).</summary>
        internal event KeyEventHandler UnhandledKeyDown;

        internal void OnUnhandledKeyDown(KeyEventArgs e) => UnhandledKeyDown?.Invoke(this, e);

        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            RadElement hit = null;
            for (int i = RootElement.Children.Count - 1; i >= 0 && hit == null; i--)
                hit = RootElement.Children[i].HitTest(e.Location);
            if (hit == null) return;
            focusedElement = hit;
            if (CanFocus && !(hit is IControlHostElement)) Focus();
            for (RadElement el = hit; el != null; el = el.Parent)
                el.OnMouseDown(e);
        }

        #endregion
    }
}
