// Stand-in for Telerik UI for WinForms, written for this project: text box elements. A
// RadTextBoxItem shows a real WinForms TextBox over its bounds in the host control; its keys go to
// the element that owns it (OnKeyDown/OnKeyPress), a key that element leaves unhandled goes
// on to the host. TextChanging comes before TextChanged and, when cancelled, puts the old text back.
// Base classes: RadEditorElement (border + TextBoxItem) for RadTextBoxElement and
// RadTextBoxControlElement.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Telerik.WinControls.Primitives;

namespace Telerik.WinControls
{
    public class TextChangingEventArgs : CancelEventArgs
    {
        internal TextChangingEventArgs(string newValue)
        {
            NewValue = newValue;
        }

        public string NewValue { get; }
    }

    public delegate void TextChangingEventHandler(object sender, TextChangingEventArgs e);
}

namespace Telerik.WinControls.UI
{
    /// <summary>
    /// A text box; its WinForms TextBox exists while the item is in a host control (made when it
    /// goes in, disposed when it comes out; text and alignment are kept).
    /// </summary>
    public class RadTextBoxItem : RadElement, IControlHostElement
    {
        TextBox textBox;
        string text = string.Empty;
        HorizontalAlignment textAlign;
        Color backColor = SystemColors.Window;
        bool reverting;

        public RadTextBoxItem()
        {
            StretchVertically = false;
            Alignment = ContentAlignment.MiddleLeft;
        }

        TextBox Create()
        {
            var box = new TextBox { BorderStyle = BorderStyle.None, Visible = false, Text = text, TextAlign = textAlign, BackColor = backColor };
            box.TextChanged += TextBox_TextChanged;
            box.KeyDown += (s, e) => Route(e);
            box.KeyPress += (s, e) => KeyTarget.CallKeyPress(e);
            box.GotFocus += (s, e) => ElementTree?.FocusElementOnly(KeyTarget);
            return box;
        }

        /// <summary>The element whose key handlers see this box's keys.</summary>
        internal RadElement KeyTarget => (RadElement)(Parent as RadEditorElement) ?? this;

        Control IControlHostElement.HostedControl => textBox;

        public event TextChangingEventHandler TextChanging;
        internal event EventHandler TextChanged;

        internal string Text
        {
            get => textBox?.Text ?? text;
            set
            {
                value = value ?? string.Empty;
                if (textBox != null)
                {
                    textBox.Text = value;
                    return;
                }
                if (value == text || !Changing(value)) return;
                text = value;
                TextChanged?.Invoke(this, EventArgs.Empty);
            }
        }

        internal HorizontalAlignment TextAlign
        {
            get => textAlign;
            set { textAlign = value; if (textBox != null) textBox.TextAlign = value; }
        }

        internal Color BackColor
        {
            get => backColor;
            set { backColor = value; if (textBox != null) textBox.BackColor = value; }
        }

        internal void Focus(bool selectAll)
        {
            if (textBox == null) return;
            textBox.Focus();
            if (selectAll) textBox.SelectAll();
        }

        void Route(KeyEventArgs e)
        {
            KeyTarget.CallKeyDown(e);
            if (!e.Handled) ElementTree?.OnUnhandledKeyDown(e);
            if (e.Handled) e.SuppressKeyPress = true;
        }

        bool Changing(string newText)
        {
            var args = new TextChangingEventArgs(newText);
            TextChanging?.Invoke(this, args);
            return !args.Cancel;
        }

        void TextBox_TextChanged(object sender, EventArgs e)
        {
            if (reverting) return;
            if (!Changing(textBox.Text))
            {
                reverting = true;
                int caret = Math.Max(0, textBox.SelectionStart - 1);
                textBox.Text = text;
                textBox.SelectionStart = Math.Min(caret, text.Length);
                reverting = false;
                return;
            }
            text = textBox.Text;
            TextChanged?.Invoke(this, EventArgs.Empty);
        }

        protected override SizeF MeasureOverride(SizeF availableSize)
        {
            Font font = ElementTree?.Font ?? Control.DefaultFont;
            SizeF t = VisualElement.MeasureText(Text.Length > 0 ? Text : "0", font);
            return new SizeF(Math.Max(60, t.Width), textBox?.PreferredHeight ?? (int)Math.Ceiling(font.GetHeight()) + 3);
        }

        internal override void OnElementTreeChanged(RadControl oldTree, RadControl newTree)
        {
            if (textBox != null)
            {
                text = textBox.Text;
                textBox.Dispose();
                textBox = null;
            }
            if (newTree != null)
            {
                textBox = Create();
                textBox.Font = newTree.Font;
                newTree.Controls.Add(textBox);
                newTree.RequestLayout();
            }
        }

        protected override void DisposeManagedResources()
        {
            textBox?.Dispose();
            base.DisposeManagedResources();
        }
    }

    /// <summary>A framed text box: Border, then TextBoxItem over the padded area.</summary>
    public class RadEditorElement : LightVisualElement
    {
        public RadEditorElement()
        {
            TextBoxItem = new RadTextBoxItem();
            Border = new BorderPrimitive();
            Children.Add(Border);
            Children.Add(TextBoxItem);
            TextBoxItem.TextChanged += (s, e) => OnTextChanged(e);
            Padding = new Padding(2);
            DrawFill = true;
            BackColor = SystemColors.Window;
            StretchVertically = false;
        }

        public RadTextBoxItem TextBoxItem { get; }

        public BorderPrimitive Border { get; }

        public override string Text
        {
            get => TextBoxItem.Text;
            set => TextBoxItem.Text = value;
        }

        public HorizontalAlignment TextAlign
        {
            get => TextBoxItem.TextAlign;
            set => TextBoxItem.TextAlign = value;
        }

        internal override void PaintText(Telerik.WinControls.Paint.IGraphics graphics, Rectangle rectangle)
        {
        }

        protected override SizeF MeasureOverride(SizeF availableSize)
        {
            Padding p = Padding;
            SizeF inner = new SizeF(Math.Max(0, availableSize.Width - p.Horizontal), Math.Max(0, availableSize.Height - p.Vertical));
            float w = 0, h = 0;
            foreach (RadElement child in Children)
            {
                if (child == Border) continue;
                child.Measure(inner);
                // children beside the text box (a unit, a button) sit next to it on one line
                w += child.DesiredSize.Width;
                h = Math.Max(h, child.DesiredSize.Height);
            }
            Border.Measure(availableSize);
            return new SizeF(w + p.Horizontal, h + p.Vertical);
        }

        /// <summary>
        /// The border frames the whole element; other children (a unit, a button) keep their
        /// desired width at the right end, the text box takes the rest.
        /// </summary>
        protected override SizeF ArrangeOverride(SizeF finalSize)
        {
            Border.Arrange(new RectangleF(0, 0, finalSize.Width, finalSize.Height));
            Padding p = Padding;
            float left = p.Left, right = finalSize.Width - p.Right;
            float top = p.Top, height = Math.Max(0, finalSize.Height - p.Vertical);
            foreach (RadElement child in Children)
            {
                if (child == Border || child == TextBoxItem) continue;
                float w = child.DesiredSize.Width;
                child.Arrange(new RectangleF(right - w, top, w, height));
                right -= w;
            }
            TextBoxItem.Arrange(new RectangleF(left, top, Math.Max(0, right - left), height));
            return finalSize;
        }

    }

    public class RadTextBoxElement : RadEditorElement
    {
    }

    public class RadTextBoxControlElement : RadEditorElement
    {
    }
}
