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
                // Unset first: the Text writes below fire the TextChanged handlers, which leave a
                // missing package alone, so showing the values does not change them.
                this.package = null;
                this.boxEigenkapital.Text = value.eigenkapital.ToString("#,###.##");
                // The box shows a percent and the package stores a fraction. The format rounds to
                // two decimals for display only. A zero shows as an empty box.
                this.boxCEShare.Text = (value.CEShare*100).ToString("#,###.##");
                this.boxBilanzsumme.Text = value.bilanzsumme.ToString("#,###.##");
                this.boxSteuersatz.Text = (value.steuersatz*100).ToString("#,###.##");
                this.package = value;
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
        /// Text that does not parse, or that comes while no package is set, leaves the stored
        /// value unchanged.
        /// </summary>
        private void boxEigenkapital_TextChanged(object sender, EventArgs e)
        {
            double temp;
            if (package != null && double.TryParse(this.boxEigenkapital.Text, out temp))
            {
                package.eigenkapital = temp;
            }
        }

        private void boxBilanzsumme_TextChanged(object sender, EventArgs e)
        {
            double temp;
            if (package != null && double.TryParse(this.boxBilanzsumme.Text, out temp))
            {
                package.bilanzsumme = temp;
            }
        }

        private void boxCEShare_TextChanged(object sender, EventArgs e)
        {
            double temp;
            if (package != null && double.TryParse(this.boxCEShare.Text, out temp))
            {
                package.CEShare = temp / 100;
            }
        }

        private void boxSteuersatz_TextChanged(object sender, EventArgs e)
        {
            double temp;
            if (package != null && double.TryParse(this.boxSteuersatz.Text, out temp))
            {
                package.steuersatz = temp/100;
            }
        }
    }
}
