namespace Risikoaggregation
{
    partial class InputControl
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(InputControl));
            this.boxGefährdungResult = new Telerik.WinControls.UI.RadLabel();
            this.radLabel1 = new Telerik.WinControls.UI.RadLabel();
            this.boxPD = new Telerik.WinControls.UI.RadLabel();
            this.boxEKResult = new Telerik.WinControls.UI.RadLabel();
            this.boxBilanzsumme = new Telerik.WinControls.UI.RadTextBoxControl();
            this.boxEigenkapital = new Telerik.WinControls.UI.RadTextBoxControl();
            this.radLabel6 = new Telerik.WinControls.UI.RadLabel();
            this.radLabel4 = new Telerik.WinControls.UI.RadLabel();
            this.boxCEShare = new Telerik.WinControls.UI.RadTextBox();
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.radLabel2 = new Telerik.WinControls.UI.RadLabel();
            this.boxSteuersatz = new Telerik.WinControls.UI.RadTextBox();
            this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.boxGefährdungResult)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.radLabel1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.boxPD)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.boxEKResult)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.boxBilanzsumme)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.boxEigenkapital)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.radLabel6)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.radLabel4)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.boxCEShare)).BeginInit();
            this.tableLayoutPanel1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.radLabel2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.boxSteuersatz)).BeginInit();
            this.SuspendLayout();
            // 
            // boxGefährdungResult
            // 
            resources.ApplyResources(this.boxGefährdungResult, "boxGefährdungResult");
            this.boxGefährdungResult.BackColor = System.Drawing.Color.Transparent;
            this.boxGefährdungResult.Name = "boxGefährdungResult";
            this.boxGefährdungResult.RootElement.ControlBounds = new System.Drawing.Rectangle(318, 54, 64, 22);
            // 
            // radLabel1
            // 
            resources.ApplyResources(this.radLabel1, "radLabel1");
            this.radLabel1.BackColor = System.Drawing.Color.Transparent;
            this.radLabel1.Name = "radLabel1";
            this.radLabel1.RootElement.ControlBounds = new System.Drawing.Rectangle(3, 56, 210, 18);
            // 
            // boxPD
            // 
            resources.ApplyResources(this.boxPD, "boxPD");
            this.boxPD.BackColor = System.Drawing.Color.Transparent;
            this.boxPD.Name = "boxPD";
            this.boxPD.RootElement.ControlBounds = new System.Drawing.Rectangle(319, 29, 62, 20);
            // 
            // boxEKResult
            // 
            this.boxEKResult.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(this.boxEKResult, "boxEKResult");
            this.boxEKResult.Name = "boxEKResult";
            this.boxEKResult.RootElement.ControlBounds = new System.Drawing.Rectangle(319, 3, 2, 2);
            // 
            // boxBilanzsumme
            // 
            resources.ApplyResources(this.boxBilanzsumme, "boxBilanzsumme");
            this.boxBilanzsumme.BackColor = System.Drawing.SystemColors.ControlLightLight;
            this.boxBilanzsumme.Name = "boxBilanzsumme";
            this.boxBilanzsumme.RootElement.ControlBounds = new System.Drawing.Rectangle(219, 29, 93, 20);
            this.boxBilanzsumme.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            this.boxBilanzsumme.TextChanged += new System.EventHandler(this.boxBilanzsumme_TextChanged);
            // 
            // boxEigenkapital
            // 
            resources.ApplyResources(this.boxEigenkapital, "boxEigenkapital");
            this.boxEigenkapital.BackColor = System.Drawing.SystemColors.ControlLightLight;
            this.boxEigenkapital.Name = "boxEigenkapital";
            this.boxEigenkapital.RootElement.ControlBounds = new System.Drawing.Rectangle(219, 3, 93, 20);
            this.boxEigenkapital.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            this.boxEigenkapital.TextChanged += new System.EventHandler(this.boxEigenkapital_TextChanged);
            // 
            // radLabel6
            // 
            resources.ApplyResources(this.radLabel6, "radLabel6");
            this.radLabel6.BackColor = System.Drawing.Color.Transparent;
            this.radLabel6.Name = "radLabel6";
            this.radLabel6.RootElement.ControlBounds = new System.Drawing.Rectangle(3, 30, 151, 18);
            // 
            // radLabel4
            // 
            resources.ApplyResources(this.radLabel4, "radLabel4");
            this.radLabel4.BackColor = System.Drawing.Color.Transparent;
            this.radLabel4.Name = "radLabel4";
            this.radLabel4.RootElement.ControlBounds = new System.Drawing.Rectangle(3, 4, 146, 18);
            // 
            // boxCEShare
            // 
            resources.ApplyResources(this.boxCEShare, "boxCEShare");
            this.boxCEShare.BackColor = System.Drawing.SystemColors.ControlLightLight;
            this.boxCEShare.Name = "boxCEShare";
            this.boxCEShare.RootElement.ControlBounds = new System.Drawing.Rectangle(219, 55, 93, 20);
            this.boxCEShare.RootElement.StretchVertically = true;
            this.boxCEShare.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            this.boxCEShare.TextChanged += new System.EventHandler(this.boxCEShare_TextChanged);
            // 
            // tableLayoutPanel1
            // 
            resources.ApplyResources(this.tableLayoutPanel1, "tableLayoutPanel1");
            this.tableLayoutPanel1.Controls.Add(this.radLabel2, 0, 3);
            this.tableLayoutPanel1.Controls.Add(this.boxCEShare, 1, 2);
            this.tableLayoutPanel1.Controls.Add(this.radLabel4, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.radLabel6, 0, 1);
            this.tableLayoutPanel1.Controls.Add(this.boxEigenkapital, 1, 0);
            this.tableLayoutPanel1.Controls.Add(this.boxBilanzsumme, 1, 1);
            this.tableLayoutPanel1.Controls.Add(this.boxEKResult, 2, 0);
            this.tableLayoutPanel1.Controls.Add(this.boxPD, 2, 1);
            this.tableLayoutPanel1.Controls.Add(this.radLabel1, 0, 2);
            this.tableLayoutPanel1.Controls.Add(this.boxGefährdungResult, 2, 2);
            this.tableLayoutPanel1.Controls.Add(this.boxSteuersatz, 1, 3);
            this.tableLayoutPanel1.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.FixedSize;
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            // 
            // radLabel2
            // 
            resources.ApplyResources(this.radLabel2, "radLabel2");
            this.radLabel2.BackColor = System.Drawing.Color.Transparent;
            this.radLabel2.Name = "radLabel2";
            this.radLabel2.RootElement.ControlBounds = new System.Drawing.Rectangle(3, 85, 58, 18);
            // 
            // boxSteuersatz
            // 
            resources.ApplyResources(this.boxSteuersatz, "boxSteuersatz");
            this.boxSteuersatz.BackColor = System.Drawing.SystemColors.ControlLightLight;
            this.boxSteuersatz.Name = "boxSteuersatz";
            this.boxSteuersatz.RootElement.ControlBounds = new System.Drawing.Rectangle(219, 84, 93, 20);
            this.boxSteuersatz.RootElement.StretchVertically = true;
            this.boxSteuersatz.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            this.boxSteuersatz.TextChanged += new System.EventHandler(this.boxSteuersatz_TextChanged);
            // 
            // InputControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tableLayoutPanel1);
            this.Name = "InputControl";
            ((System.ComponentModel.ISupportInitialize)(this.boxGefährdungResult)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.radLabel1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.boxPD)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.boxEKResult)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.boxBilanzsumme)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.boxEigenkapital)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.radLabel6)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.radLabel4)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.boxCEShare)).EndInit();
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.radLabel2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.boxSteuersatz)).EndInit();
            this.ResumeLayout(false);
        }

        private Telerik.WinControls.UI.RadLabel radLabel1;
        private Telerik.WinControls.UI.RadTextBoxControl boxBilanzsumme;
        private Telerik.WinControls.UI.RadTextBoxControl boxEigenkapital;
        private Telerik.WinControls.UI.RadLabel radLabel6;
        private Telerik.WinControls.UI.RadLabel radLabel4;
        private Telerik.WinControls.UI.RadTextBox boxCEShare;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel1;
        private Telerik.WinControls.UI.RadLabel radLabel2;
        private Telerik.WinControls.UI.RadTextBox boxSteuersatz;
        public Telerik.WinControls.UI.RadLabel boxGefährdungResult;
        public Telerik.WinControls.UI.RadLabel boxPD;
        public Telerik.WinControls.UI.RadLabel boxEKResult;
        private System.Windows.Forms.ToolTip toolTip1;
    }
}
