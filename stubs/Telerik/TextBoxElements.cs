// Stand-in for Telerik UI for WinForms, written for this project: text box elements. A
// RadTextBoxItem shows a real WinForms TextBox over its bounds in the host control; its keys go to
// the element that owns it (OnKeyDown/OnKeyPress/OnKeyUp), a key that element leaves unhandled goes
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
        public TextChangingEventArgs(string oldValue, string newValue)
        {
            OldValue = oldValue;
            NewValue = newValue;
        }

        public string OldValue { get; }
        public string NewValue { get; }
    }

    public delegate void TextChangingEventHandler(object sender, TextChangingEventArgs e);
}

namespace Telerik.WinControls.UI
{
    public class RadTextBoxItem : RadElement, IControlHostElement
    {
        readonly TextBox textBox;
        string lastText = string.Empty;
        bool reverting;

        public RadTextBoxItem()
        {
            textBox = new TextBox { BorderStyle = BorderStyle.None, Visible = false };
            textBox.TextChanged += TextBox_TextChanged;
            textBox.KeyDown += (s, e) => Route(e, t => t.CallKeyDown(e), true);
            textBox.KeyPress += (s, e) => { KeyTarget.CallKeyPress(e); };
            textBox.KeyUp += (s, e) => KeyTarget.CallKeyUp(e);
            textBox.GotFocus += (s, e) => ElementTree?.FocusElementOnly(KeyTarget);
            StretchVertically = false;
            Alignment = ContentAlignment.MiddleLeft;
        }

        /// <summary>The element whose key handlers see this box's keys.</summary>
        internal RadElement KeyTarget => (RadElement)(Parent as RadEditorElement) ?? this;

        Control IControlHostElement.HostedControl => textBox;

        public TextBox HostedControl => textBox;

        public event TextChangingEventHandler TextChanging;
        public event EventHandler TextChanged;

        public string Text
        {
            get => textBox.Text;
            set => textBox.Text = value ?? string.Empty;
        }

        public HorizontalAlignment TextAlign
        {
            get => textBox.TextAlign;
            set => textBox.TextAlign = value;
        }

        void Route(KeyEventArgs e, Action<RadElement> call, bool bubble)
        {
            call(KeyTarget);
            if (!e.Handled && bubble) ElementTree?.OnUnhandledKeyDown(e);
            if (e.Handled) e.SuppressKeyPress = true;
        }

        void TextBox_TextChanged(object sender, EventArgs e)
        {
            if (reverting) return;
            var args = new TextChangingEventArgs(lastText, textBox.Text);
            TextChanging?.Invoke(this, args);
            if (args.Cancel)
            {
                reverting = true;
                int caret = Math.Max(0, textBox.SelectionStart - 1);
                textBox.Text = lastText;
                textBox.SelectionStart = Math.Min(caret, lastText.Length);
                reverting = false;
                return;
            }
            lastText = textBox.Text;
            TextChanged?.Invoke(this, EventArgs.Empty);
        }

        protected override SizeF MeasureOverride(SizeF availableSize)
        {
            SizeF t = VisualElement.MeasureText(textBox.Text.Length > 0 ? textBox.Text : "0", textBox.Font);
            return new SizeF(Math.Max(60, t.Width), textBox.PreferredHeight);
        }

        protected override void OnElementTreeChanged(RadControl oldTree, RadControl newTree)
        {
            if (oldTree != null && textBox.Parent == oldTree) oldTree.Controls.Remove(textBox);
            if (newTree != null)
            {
                textBox.Font = newTree.Font;
                newTree.Controls.Add(textBox);
                newTree.RequestLayout();
            }
        }

        protected override void DisposeManagedResources()
        {
            textBox.Dispose();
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

        protected override SizeF MeasureContent(SizeF availableSize) => SizeF.Empty;

        protected override void PaintText(Telerik.WinControls.Paint.IGraphics graphics, Rectangle rectangle)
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
