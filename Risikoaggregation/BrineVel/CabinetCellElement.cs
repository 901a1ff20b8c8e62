/*
 * Draws a grid cell for a CabinetColumn whose value is a Cabinet, showing the HTML formula of the
 * Cabinet's picked illustration. Instead of formatted text, PaintContent builds a text primitive
 * over the cell's bounds on each paint, and the theme is taken from the calculator cell type.
 */
using System;
using System.Drawing;
using Evdavik.Distribution;
using Risikoaggregation.Properties;
using Telerik.WinControls;
using Telerik.WinControls.Primitives;
using Telerik.WinControls.UI;

namespace BrineVel
{
    public class CabinetCellElement : GridDataCellElement
    {
        public CabinetCellElement(GridViewColumn column, GridRowElement row)
            : base(column, row)
        {

        }

        /// <summary>
        /// The grid reuses this element only for CabinetColumn columns; the context argument is not
        /// looked at.
        /// </summary>
        public override bool IsCompatible(GridViewColumn data, object context)
        {
            return data is CabinetColumn;
        }

        protected override Type ThemeEffectiveType
        {
            get
            {
                return typeof(GridCalculatorCellElement);
            }
        }

        /// <summary>
        /// A plain cast: a null Value stays null, which PaintContent checks, while a value of
        /// another type would throw.
        /// </summary>
        private Cabinet Cabinet
        {
            get { return (Cabinet)Value; }
            set { Value = value; }
        }

        /// <summary>
        /// Returning null leaves the cell with no formatted text, so what it shows comes only from
        /// PaintContent.
        /// </summary>
        protected override string ApplyFormatString(object value)
        {
            return null;
        }

        protected override void PaintContent(Telerik.WinControls.Paint.IGraphics graphics)
        {
            if (Cabinet != null)
            {
                var textPrimitive = new TextPrimitive
                {                    
                    Text = Cabinet.PickedIllustration.HtmlFormula().Replace("<html>", "<html> "),
                    FitToSizeMode = RadFitToSizeMode.FitToParentBounds,
                    AutoSize = false,
                    Location = new Point(Location.X, Location.Y),
                    Size = new Size(Size.Width, Size.Height)
                };                
                textPrimitive.PaintPrimitive(graphics, 0, SizeF.Empty);
            }
        }
    }
}
