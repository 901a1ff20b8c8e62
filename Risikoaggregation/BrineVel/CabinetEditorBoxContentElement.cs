/*
 * Right-aligned, borderless text box used inside a CabinetDropDownElement. While the owner's popup
 * is open, key down and key press are handed to the popup content element and marked handled
 * instead of editing the box; otherwise the box behaves as a normal text box. Each text change is
 * pushed into the owner's Value and can be cancelled by the owner.
 */
using System.Windows.Forms;
using Telerik.WinControls;
using Telerik.WinControls.Primitives;
using Telerik.WinControls.UI;
using System.Drawing;

namespace BrineVel
{
    public class CabinetEditorBoxContentElement : RadTextBoxElement
    {
        private CabinetDropDownElement owner;

        public CabinetEditorBoxContentElement()
        {
            this.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            this.Alignment = ContentAlignment.MiddleCenter;

            this.TextBoxItem.TextChanging += this.TextBoxItem_TextChanging;
            this.Border.SetDefaultValueOverride(RadElement.VisibilityProperty, ElementVisibility.Hidden);
        }

        /// <summary>
        /// Without an owner, as from the parameterless constructor, no keys are redirected and text
        /// changes are never cancelled.
        /// </summary>
        public CabinetEditorBoxContentElement(CabinetDropDownElement owner)
            : this()
        {
            this.owner = owner;
        }

        protected override void DisposeManagedResources()
        {
            // Unhooks the TextChanging handler attached in the constructor.
            this.TextBoxItem.TextChanging -= this.TextBoxItem_TextChanging;
            base.DisposeManagedResources();
        }

        protected override void OnKeyDown(KeyEventArgs e)
        {
            if (owner != null && owner.IsPopupOpen)
            {
                // The popup content is focused before the key is passed on, and setting Handled
                // keeps the box from also acting on it.
                owner.PopupContentElement.Focus();
                
                owner.PopupContentElement.ProcessKeyDown(e);
                e.Handled = true;
            }
            else
            {
                base.OnKeyDown(e);
            }
        }

        protected override void OnKeyPress(System.Windows.Forms.KeyPressEventArgs e)
        {
            if (owner != null && owner.IsPopupOpen)
            {
                owner.PopupContentElement.Focus();
                owner.PopupContentElement.ProcessKeyPress(e);
                e.Handled = true;
            }
            else
            {
                base.OnKeyPress(e);
            }
        }

        private void TextBoxItem_TextChanging(object sender, TextChangingEventArgs e)
        {
            // Sets the box's new text on the owner, if it has one. The owner's
            // CancelValueChanging then decides whether the text change goes ahead.
            if (owner != null)
            {
                owner.Value = e.NewValue;
                e.Cancel = owner.CancelValueChanging;
            }
        }

        protected override void PaintOverride(Telerik.WinControls.Paint.IGraphics screenRadGraphics, Rectangle clipRectangle, float angle, SizeF scale, bool useRelativeTransformation)
        {
            base.PaintOverride(screenRadGraphics, clipRectangle, angle, scale, useRelativeTransformation);
        }
    }
}
