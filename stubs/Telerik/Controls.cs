// Stand-in for Telerik UI for WinForms, written for this project: the simple controls (label, text
// boxes, button), each a RadControl around one element.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Telerik.WinControls.UI
{
    /// <summary>A label; with AutoSize (the default) it takes the size of its text.</summary>
    public class RadLabel : RadControl
    {
        RadLabelElement element;

        public RadLabel()
        {
            AutoSize = true;
            BackColor = Color.Transparent;
        }

        protected override void CreateChildItems(RadElement parent)
        {
            element = new RadLabelElement { StretchHorizontally = true, StretchVertically = true };
            parent.Children.Add(element);
        }

        [DefaultValue(true)]
        public override bool AutoSize
        {
            get => base.AutoSize;
            set { base.AutoSize = value; AdjustSize(); }
        }

        protected override void OnTextChanged(EventArgs e)
        {
            element.Text = Text;
            AdjustSize();
            base.OnTextChanged(e);
            Invalidate();
        }

        protected override void OnFontChanged(EventArgs e)
        {
            base.OnFontChanged(e);
            AdjustSize();
        }

        public override Size GetPreferredSize(Size proposedSize)
        {
            SizeF s = VisualElement.MeasureText(string.IsNullOrEmpty(Text) ? " " : Text, Font);
            return new Size((int)Math.Ceiling(s.Width) + Padding.Horizontal, (int)Math.Ceiling(s.Height) + Padding.Vertical);
        }

        void AdjustSize()
        {
            if (AutoSize && Dock == DockStyle.None && element != null)
                Size = GetPreferredSize(Size.Empty);
        }
    }

    /// <summary>A text box control around one framed editor element; Text and TextChanged are those of the box inside.</summary>
    public abstract class RadTextBoxBase<TElement> : RadControl where TElement : RadEditorElement, new()
    {
        protected TElement element;

        protected RadTextBoxBase()
        {
            BackColor = SystemColors.Window;
        }

        protected override void CreateChildItems(RadElement parent)
        {
            element = new TElement { StretchVertically = true };
            element.TextChanged += (s, e) => OnTextChanged(e);
            parent.Children.Add(element);
        }

        public override string Text
        {
            get => element == null ? base.Text : element.Text;
            set { if (element == null) base.Text = value; else element.Text = value; }
        }

        public HorizontalAlignment TextAlign
        {
            get => element.TextAlign;
            set => element.TextAlign = value;
        }

        protected override void OnBackColorChanged(EventArgs e)
        {
            base.OnBackColorChanged(e);
            element.BackColor = BackColor;
            element.TextBoxItem.BackColor = BackColor.A == 255 ? BackColor : SystemColors.Window;
        }

        protected override void OnGotFocus(EventArgs e)
        {
            base.OnGotFocus(e);
            element.TextBoxItem.Focus(false);
        }
    }

    /// <summary>A single-line text box.</summary>
    public class RadTextBox : RadTextBoxBase<RadTextBoxElement>
    {
        public RadTextBoxElement TextBoxElement => element;

        protected override Size DefaultSize => new Size(100, 20);
    }

    /// <summary>A text box control; same behaviour as RadTextBox over a RadTextBoxControlElement.</summary>
    public class RadTextBoxControl : RadTextBoxBase<RadTextBoxControlElement>
    {
        protected override Size DefaultSize => new Size(125, 20);
    }

    /// <summary>The face of a button: fill, frame and centred text, lit while hot or pressed.</summary>
    internal class RadButtonElement : LightVisualElement
    {
        internal bool Hot, Pressed;

        public RadButtonElement()
        {
            TextAlignment = ContentAlignment.MiddleCenter;
            Padding = new Padding(4, 2, 4, 2);
        }

        internal override void PaintElement(Telerik.WinControls.Paint.IGraphics graphics, Rectangle rectangle)
        {
            // The face is drawn flat in system colours; Telerik paints buttons from its theme
            // instead.
            Color face = Pressed ? SystemColors.ControlDark : Hot ? SystemColors.ControlLight : SystemColors.Control;
            graphics.FillRectangle(Bounds, face);
            graphics.DrawRectangle(Bounds, SystemColors.ControlDarkDark);
            PaintText(graphics, rectangle);
        }
    }

    public class RadButton : RadControl
    {
        RadButtonElement element;

        protected override Size DefaultSize => new Size(110, 24);

        protected override void CreateChildItems(RadElement parent)
        {
            element = new RadButtonElement();
            parent.Children.Add(element);
        }

        protected override void OnTextChanged(EventArgs e)
        {
            element.Text = Text;
            base.OnTextChanged(e);
        }

        protected override void OnMouseEnter(EventArgs e) { element.Hot = true; Invalidate(); base.OnMouseEnter(e); }
        protected override void OnMouseLeave(EventArgs e) { element.Hot = element.Pressed = false; Invalidate(); base.OnMouseLeave(e); }
        protected override void OnMouseDown(MouseEventArgs e) { element.Pressed = true; Invalidate(); base.OnMouseDown(e); }
        protected override void OnMouseUp(MouseEventArgs e) { element.Pressed = false; Invalidate(); base.OnMouseUp(e); }

        protected override void OnKeyUp(KeyEventArgs e)
        {
            base.OnKeyUp(e);
            if (e.KeyCode == Keys.Space || e.KeyCode == Keys.Return) OnClick(EventArgs.Empty);
        }
    }
}
