using System;
using System.Drawing;
using System.Windows.Forms;
using Telerik.WinControls.UI;

namespace Risikoaggregation.UI
{
    public static class TextBoxElementExtension
    {
        /// <summary>
        /// Shows the unit right of the text, in at least width pixels.
        /// </summary>
        public static void AddUnit(this RadTextBoxElement element, string unit, int width)
        {
            var label = new RadLabelElement { Text = unit, StretchVertically = true, TextAlignment = ContentAlignment.MiddleLeft };
            label.Margin = new Padding(Math.Max(0, width - TextRenderer.MeasureText(unit, label.Font).Width), 0, 0, 0);
            element.Children.Add(label);
        }
    }
}
