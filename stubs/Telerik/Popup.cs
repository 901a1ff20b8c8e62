// Stand-in for Telerik UI for WinForms, written for this project: drop-down editors with a popup.
//
// Base class for a drop-down editor element: PopupEditorBaseElement (Telerik.WinControls.UI).
// - It draws a frame and an arrow button at its right end; its other children share the rest.
// - The popup shows the element given by the virtual PopupContent property (set it, or override
//   the getter); a click on the element or its arrow opens it below the element in a
//   FloatingWindow (another click closes it), ClosePopup() hides it, IsPopupOpen tells.
// - The popup is at least MinPopupWidth x MinPopupHeight and at least as wide as the element; it
//   grows to what the content and its children measure.
// - In the popup, Return goes on to the element's own host (a grid editor ends the edit), Escape
//   closes the popup; the popup closes when another window is activated or a mouse button goes
//   down outside it and outside the element.
// - ValueChangingEventArgs/ValueChangingEventHandler serve value-changing events.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Telerik.WinControls.Paint;
using Telerik.WinControls.UI.Docking;

namespace Telerik.WinControls
{
    public class ValueChangingEventArgs : CancelEventArgs
    {
        public ValueChangingEventArgs(object newValue, object oldValue)
        {
            NewValue = newValue;
            OldValue = oldValue;
        }

        public object NewValue { get; }
        public object OldValue { get; }
    }

    public delegate void ValueChangingEventHandler(object sender, ValueChangingEventArgs e);
}

namespace Telerik.WinControls.UI
{
    /// <summary>The small button with a down arrow.</summary>
    internal class RadArrowButtonElement : LightVisualElement
    {
        public RadArrowButtonElement()
        {
            StretchHorizontally = false;
        }

        protected override SizeF MeasureOverride(SizeF availableSize) => new SizeF(17, 14);

        internal override void PaintElement(IGraphics graphics, Rectangle rectangle)
        {
            Rectangle b = Bounds;
            graphics.FillRectangle(b, SystemColors.Control);
            graphics.DrawLine(SystemColors.ControlDark, b.X, b.Y, b.X, b.Bottom - 1);
            int cx = b.X + b.Width / 2, cy = b.Y + b.Height / 2;
            Graphics g = (Graphics)graphics.UnderlayGraphics;
            using (var brush = new SolidBrush(SystemColors.ControlText))
                g.FillPolygon(brush, new[] { new Point(cx - 4, cy - 2), new Point(cx + 4, cy - 2), new Point(cx, cy + 2) });
        }
    }

    public class PopupEditorBaseElement : LightVisualElement
    {
        FloatingWindow popup;
        OutsideClick outside;

        /// <summary>Closes the popup when a mouse button goes down outside it and outside the element's host.</summary>
        sealed class OutsideClick : IMessageFilter
        {
            readonly PopupEditorBaseElement owner;

            public OutsideClick(PopupEditorBaseElement owner)
            {
                this.owner = owner;
            }

            public bool PreFilterMessage(ref Message m)
            {
                const int WM_LBUTTONDOWN = 0x201, WM_RBUTTONDOWN = 0x204, WM_MBUTTONDOWN = 0x207, WM_NCLBUTTONDOWN = 0xA1;
                if (m.Msg != WM_LBUTTONDOWN && m.Msg != WM_RBUTTONDOWN && m.Msg != WM_MBUTTONDOWN && m.Msg != WM_NCLBUTTONDOWN) return false;
                Control target = Control.FromChildHandle(m.HWnd);
                RadControl host = owner.ElementTree;
                bool inside = target != null && (target.FindForm() == owner.popup || target == host || (host != null && host.Contains(target)));
                // closed after the filters ran: the filter list must not change while they run
                if (!inside && host != null && host.IsHandleCreated) host.BeginInvoke((MethodInvoker)owner.ClosePopup);
                return false;
            }
        }

        public PopupEditorBaseElement()
        {
            ArrowButton = new RadArrowButtonElement();
            Children.Add(ArrowButton);
            DrawFill = true;
            DrawBorder = true;
            BackColor = SystemColors.Window;
        }

        internal RadArrowButtonElement ArrowButton { get; }

        public int MinPopupWidth { get; set; }

        public int MinPopupHeight { get; set; }

        /// <summary>The element the popup shows.</summary>
        public virtual RadElement PopupContent { get; set; }

        public virtual bool IsPopupOpen => popup != null && popup.Visible;

        internal void ShowPopup()
        {
            if (IsPopupOpen) return;
            RadElement content = PopupContent;
            RadControl host = ElementTree;
            if (content == null || host == null) return;
            if (popup == null || popup.IsDisposed)
            {
                popup = new FloatingWindow();
                popup.Deactivate += (s, e) => ClosePopup();
                popup.Host.UnhandledKeyDown += Popup_KeyDown;
            }
            popup.SetContent(content);
            Rectangle r = ControlBoundingRectangle;
            Size size = popup.SizeFor(content, new Size(Math.Max(r.Width, MinPopupWidth), MinPopupHeight));
            Point at = host.PointToScreen(new Point(r.Left, r.Bottom));
            Rectangle screen = Screen.FromControl(host).WorkingArea;
            if (at.Y + size.Height > screen.Bottom) at.Y = host.PointToScreen(new Point(r.Left, r.Top)).Y - size.Height;
            if (at.X + size.Width > screen.Right) at.X = Math.Max(screen.Left, screen.Right - size.Width);
            popup.Bounds = new Rectangle(at, size);
            popup.Show(host.FindForm());
            popup.Host.DoElementLayout();
            if (outside == null) outside = new OutsideClick(this);
            Application.AddMessageFilter(outside);
        }

        public virtual void ClosePopup()
        {
            if (outside != null) Application.RemoveMessageFilter(outside);
            if (!IsPopupOpen) return;
            popup.Hide();
        }

        internal void TogglePopup()
        {
            if (IsPopupOpen) ClosePopup();
            else ShowPopup();
        }

        void Popup_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Escape)
            {
                ClosePopup();
                e.Handled = true;
            }
            else if (e.KeyCode == Keys.Return)
            {
                ElementTree?.OnUnhandledKeyDown(e);
            }
        }

        internal override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            if (e.Button == MouseButtons.Left) TogglePopup();
        }

        protected override SizeF MeasureOverride(SizeF availableSize)
        {
            Padding p = Padding;
            SizeF inner = new SizeF(Math.Max(0, availableSize.Width - p.Horizontal), Math.Max(0, availableSize.Height - p.Vertical));
            ArrowButton.Measure(inner);
            float w = ArrowButton.DesiredSize.Width, h = ArrowButton.DesiredSize.Height;
            foreach (RadElement child in Children)
            {
                if (child == ArrowButton) continue;
                child.Measure(new SizeF(Math.Max(0, inner.Width - ArrowButton.DesiredSize.Width), inner.Height));
                w = Math.Max(w, child.DesiredSize.Width + ArrowButton.DesiredSize.Width);
                h = Math.Max(h, child.DesiredSize.Height);
            }
            return new SizeF(w + p.Horizontal, h + p.Vertical);
        }

        protected override SizeF ArrangeOverride(SizeF finalSize)
        {
            Padding p = Padding;
            float aw = ArrowButton.DesiredSize.Width;
            float h = Math.Max(0, finalSize.Height - p.Vertical);
            ArrowButton.Arrange(new RectangleF(finalSize.Width - p.Right - aw, p.Top, aw, h));
            foreach (RadElement child in Children)
                if (child != ArrowButton)
                    child.Arrange(new RectangleF(p.Left, p.Top, Math.Max(0, finalSize.Width - p.Horizontal - aw), h));
            return finalSize;
        }

        protected override void DisposeManagedResources()
        {
            popup?.Dispose();
            base.DisposeManagedResources();
        }
    }
}

namespace Telerik.WinControls.UI.Docking
{
    /// <summary>A borderless tool window that shows one element (used as the popup of drop-downs).</summary>
    public class FloatingWindow : Form
    {
        internal FloatingWindow()
        {
            FormBorderStyle = FormBorderStyle.None;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.Manual;
            BackColor = SystemColors.ControlDark;
            Padding = new Padding(1);
            Host = new ElementHostControl { Dock = DockStyle.Fill };
            Controls.Add(Host);
        }

        internal ElementHostControl Host { get; }

        internal void SetContent(RadElement content)
        {
            if (Host.RootElement.Children.Contains(content)) return;
            Host.RootElement.Children.Clear();
            Host.RootElement.Children.Add(content);
        }

        /// <summary>The size the content needs, at least the given minimum.</summary>
        internal Size SizeFor(RadElement content, Size minimum)
        {
            var avail = new SizeF(Math.Max(1, minimum.Width), Math.Max(1, minimum.Height));
            content.Measure(avail);
            float w = Math.Max(avail.Width, content.DesiredSize.Width), h = Math.Max(avail.Height, content.DesiredSize.Height);
            Padding p = content.Padding;
            foreach (RadElement child in content.Children)
            {
                w = Math.Max(w, child.DesiredSize.Width + p.Horizontal);
                h = Math.Max(h, child.DesiredSize.Height + p.Vertical);
            }
            return new Size((int)Math.Ceiling(w) + 2, (int)Math.Ceiling(h) + 2);
        }
    }
}

namespace Telerik.WinControls.UI
{
    /// <summary>A RadControl that shows whatever elements are put under its root.</summary>
    internal class ElementHostControl : RadControl
    {
        public ElementHostControl()
        {
            BackColor = SystemColors.Window;
        }
    }
}
