/*
 * Draws a dark 2-pixel separator line that, when given a caption, starts after a label sized to
 * fit the text. The designer code creates the hidden label and the panel, and this constructor
 * then sets a transparent background and lays both out around the caption.
 */
#region Using

using System;
using System.Windows.Forms;
using System.Drawing;

#endregion

namespace Evdavik.BaseCtrl
{
    public partial class SeparatorLine : UserControl
    {

        #region Constructores

        public SeparatorLine(string text="")
        {
            

            //This call is required by the Windows Form Designer.
            InitializeComponent();

            //Add any initialization after the InitializeComponent() call
            SetStyle(ControlStyles.SupportsTransparentBackColor, true);
            this.BackColor = Color.Transparent;

            //--Seteo el Texto en el Label

            var g = this.CreateGraphics();

            // With an empty caption the label stays hidden and the control keeps its 2-pixel
            // designer height.
            if (text != "")
            {
                this.LabelControl.Visible = true;
                this.LabelControl.Text = text;
                this.Height = 20;
                // Measured text width plus 5 pixels, rounded; for example 80.4 becomes 85.
                this.LabelControl.Width = System.Convert.ToInt32(System.Math.Round(g.MeasureString(this.LabelControl.Text, this.LabelControl.Font).Width + 5));
                this.Panel1.Left = this.LabelControl.Width;
                // Shrinking by the label width keeps the line's right edge where the designer
                // placed it.
                this.Panel1.Width = this.Panel1.Width - this.LabelControl.Width;
                // Top 9 centers the 2-pixel line in the 20-pixel height.
                this.Panel1.Top = 9;

            }
            g.Dispose();
            //----------------------------


            this.Anchor = ((AnchorStyles.Top | AnchorStyles.Left) | AnchorStyles.Right);
            #endregion



        }



    }
}
