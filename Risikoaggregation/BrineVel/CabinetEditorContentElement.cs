/*
 * Centred label counterpart of the box content element: while the owner's popup is open it sends
 * key down and key press to the popup content element and marks them handled, otherwise keys get
 * the normal label handling.
 */
using System.Windows.Forms;
using Telerik.WinControls;
using Telerik.WinControls.Primitives;
using Telerik.WinControls.UI;
using System.Drawing;

namespace BrineVel
{
    public class CabinetEditorContentElement : RadLabelElement
    {


        private CabinetDropDownElement owner;

        public CabinetEditorContentElement()
        {
            this.Alignment = ContentAlignment.MiddleCenter;
        }

        /// <summary>
        /// With no owner, keys always go to the base label handling.
        /// </summary>
        public CabinetEditorContentElement(CabinetDropDownElement owner)
            : this()
        {
            this.owner = owner;
        }

        protected override void DisposeManagedResources()
        {
            base.DisposeManagedResources();
        }

        protected override void OnKeyDown(KeyEventArgs e)
        {
            if (owner != null && owner.IsPopupOpen)
            {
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

        protected override void PaintOverride(Telerik.WinControls.Paint.IGraphics screenRadGraphics, Rectangle clipRectangle, float angle, SizeF scale, bool useRelativeTransformation)
        {
            // Cuts 5 pixels off the left of the clip area while keeping its right edge: a clip at
            // X 0 with width 100 becomes X 5 with width 95, still ending at 100.
            clipRectangle = new Rectangle(clipRectangle.Left + 5, clipRectangle.Top, clipRectangle.Width - 5, clipRectangle.Height);
            base.PaintOverride(screenRadGraphics, clipRectangle, angle, scale, useRelativeTransformation);
        }
    }
}
