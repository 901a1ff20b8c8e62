using System;
using System.ComponentModel;
using System.Windows.Forms;
using Risikoaggregation.Data;
using Risikoaggregation.UI;
using Risikoaggregation.Properties;

namespace Risikoaggregation
{
    public partial class InputControl : UserControl
    {
        private ProjectPackage package;
        public InputControl()
        {
            InitializeComponent();
            boxCEShare.TextBoxElement.AddUnit("%", 10);
            boxSteuersatz.TextBoxElement.AddUnit("%", 10);
            toolTip1.SetToolTip(boxEKResult, Resources.TipEKResult);
            toolTip1.SetToolTip(boxPD, Resources.TipPD);
            toolTip1.SetToolTip(boxGefährdungResult, Resources.TipGefährdungResult);
        }

        
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        [Browsable(false)]
        public ProjectPackage Package
        {
            get { return this.package; }
            set
            {
                // Assign first: the Text writes below fire the TextChanged handlers, which parse
                // the text back into this package.
                this.package = value;
                this.boxEigenkapital.Text = value.eigenkapital.ToString("#,###.##");
                // The box shows a percent and the package stores a fraction. The format rounds to
                // two decimals and the handler writes that back, so 0.29825 is stored again as
                // 0.2983. A zero shows as an empty box.
                this.boxCEShare.Text = (value.CEShare*100).ToString("#,###.##");
                this.boxBilanzsumme.Text = value.bilanzsumme.ToString("#,###.##");
                this.boxSteuersatz.Text = (value.steuersatz*100).ToString("#,###.##");
                // Clears results left over from the previous package.
                this.SetResults(String.Empty, String.Empty, String.Empty);
            }
        }

        /// <summary>
        /// The third argument fills the default-probability box.
        /// </summary>
        public void SetResults(String EKResult, String GefährdungResult, String RatingResult)
        {
            this.boxEKResult.Text = EKResult;
            this.boxPD.Text = RatingResult;
            this.boxGefährdungResult.Text = GefährdungResult;
        }

        /// <summary>
        /// Text that does not parse leaves the stored value unchanged. Package must be set before
        /// any text parses.
        /// </summary>
        private void boxEigenkapital_TextChanged(object sender, EventArgs e)
        {
            double temp;
            if (double.TryParse(this.boxEigenkapital.Text, out temp))
            {
                package.eigenkapital = temp;
            }
        }

        private void boxBilanzsumme_TextChanged(object sender, EventArgs e)
        {
            double temp;
            if (double.TryParse(this.boxBilanzsumme.Text, out temp))
            {
                package.bilanzsumme = temp;
            }
        }

        private void boxCEAbschlag_TextChanged(object sender, EventArgs e)
        {
            double temp;
            if (double.TryParse(this.boxCEShare.Text, out temp))
            {
                package.CEShare = temp / 100;
            }
        }

        private void boxSteuersatz_TextChanged(object sender, EventArgs e)
        {
            double temp;
            if (double.TryParse(this.boxSteuersatz.Text, out temp))
            {
                package.steuersatz = temp/100;
            }
        }
    }
}
