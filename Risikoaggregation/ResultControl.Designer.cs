namespace Risikoaggregation
{
    partial class ResultControl
    {
        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ResultControl));
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.radLabel1 = new Telerik.WinControls.UI.RadLabel();
            this.labelrow1 = new Telerik.WinControls.UI.RadLabel();
            this.labelrow2 = new Telerik.WinControls.UI.RadLabel();
            this.labelcol2 = new Telerik.WinControls.UI.RadLabel();
            this.labelcol1 = new System.Windows.Forms.Label();
            this.labelrow5 = new Telerik.WinControls.UI.RadLabel();
            this.labelrow4 = new Telerik.WinControls.UI.RadLabel();
            this.labelrow3 = new Telerik.WinControls.UI.RadLabel();
            this.btnCopy = new Telerik.WinControls.UI.RadButton();
            this.labelrow7 = new Telerik.WinControls.UI.RadLabel();
            this.labelrow8 = new Telerik.WinControls.UI.RadLabel();
            this.labelcol3 = new Telerik.WinControls.UI.RadLabel();
            this.labelcol4 = new Telerik.WinControls.UI.RadLabel();
            this.labelCol3a = new Telerik.WinControls.UI.RadLabel();
            this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
            this.tableLayoutPanel1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.radLabel1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.labelrow1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.labelrow2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.labelcol2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.labelrow5)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.labelrow4)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.labelrow3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.btnCopy)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.labelrow7)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.labelrow8)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.labelcol3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.labelcol4)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.labelCol3a)).BeginInit();
            this.SuspendLayout();
            // 
            // tableLayoutPanel1
            // 
            resources.ApplyResources(this.tableLayoutPanel1, "tableLayoutPanel1");
            this.tableLayoutPanel1.Controls.Add(this.radLabel1, 0, 4);
            this.tableLayoutPanel1.Controls.Add(this.labelrow1, 0, 1);
            this.tableLayoutPanel1.Controls.Add(this.labelrow2, 0, 2);
            this.tableLayoutPanel1.Controls.Add(this.labelcol2, 2, 0);
            this.tableLayoutPanel1.Controls.Add(this.labelcol1, 1, 0);
            this.tableLayoutPanel1.Controls.Add(this.labelrow5, 0, 6);
            this.tableLayoutPanel1.Controls.Add(this.labelrow4, 0, 5);
            this.tableLayoutPanel1.Controls.Add(this.labelrow3, 0, 3);
            this.tableLayoutPanel1.Controls.Add(this.btnCopy, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.labelrow7, 0, 7);
            this.tableLayoutPanel1.Controls.Add(this.labelrow8, 0, 8);
            this.tableLayoutPanel1.Controls.Add(this.labelcol3, 3, 0);
            this.tableLayoutPanel1.Controls.Add(this.labelcol4, 5, 0);
            this.tableLayoutPanel1.Controls.Add(this.labelCol3a, 4, 0);
            this.tableLayoutPanel1.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.FixedSize;
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            // 
            // radLabel1
            // 
            resources.ApplyResources(this.radLabel1, "radLabel1");
            this.radLabel1.Name = "radLabel1";
            // 
            // labelrow1
            // 
            resources.ApplyResources(this.labelrow1, "labelrow1");
            this.labelrow1.Name = "labelrow1";
            // 
            // labelrow2
            // 
            resources.ApplyResources(this.labelrow2, "labelrow2");
            this.labelrow2.Name = "labelrow2";
            // 
            // labelcol2
            // 
            resources.ApplyResources(this.labelcol2, "labelcol2");
            this.labelcol2.Name = "labelcol2";
            // 
            // labelcol1
            // 
            resources.ApplyResources(this.labelcol1, "labelcol1");
            this.labelcol1.Name = "labelcol1";
            // 
            // labelrow5
            // 
            resources.ApplyResources(this.labelrow5, "labelrow5");
            this.labelrow5.Name = "labelrow5";
            // 
            // labelrow4
            // 
            resources.ApplyResources(this.labelrow4, "labelrow4");
            this.labelrow4.Name = "labelrow4";
            // 
            // labelrow3
            // 
            resources.ApplyResources(this.labelrow3, "labelrow3");
            this.labelrow3.Name = "labelrow3";
            // 
            // btnCopy
            // 
            resources.ApplyResources(this.btnCopy, "btnCopy");
            this.btnCopy.Name = "btnCopy";
            this.btnCopy.Click += new System.EventHandler(this.btnCopy_Click);
            // 
            // labelrow7
            // 
            resources.ApplyResources(this.labelrow7, "labelrow7");
            this.labelrow7.Name = "labelrow7";
            // 
            // labelrow8
            // 
            resources.ApplyResources(this.labelrow8, "labelrow8");
            this.labelrow8.Name = "labelrow8";
            // 
            // labelcol3
            // 
            resources.ApplyResources(this.labelcol3, "labelcol3");
            this.labelcol3.Name = "labelcol3";
            // 
            // labelcol4
            // 
            resources.ApplyResources(this.labelcol4, "labelcol4");
            this.labelcol4.Name = "labelcol4";
            // 
            // labelCol3a
            // 
            resources.ApplyResources(this.labelCol3a, "labelCol3a");
            this.labelCol3a.Name = "labelCol3a";
            // 
            // ResultControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tableLayoutPanel1);
            this.Name = "ResultControl";
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.radLabel1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.labelrow1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.labelrow2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.labelcol2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.labelrow5)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.labelrow4)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.labelrow3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.btnCopy)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.labelrow7)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.labelrow8)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.labelcol3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.labelcol4)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.labelCol3a)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel1;
        private Telerik.WinControls.UI.RadLabel labelrow1;
        private Telerik.WinControls.UI.RadLabel labelrow2;
        private Telerik.WinControls.UI.RadLabel labelrow4;
        private Telerik.WinControls.UI.RadLabel labelcol2;
        private Telerik.WinControls.UI.RadLabel labelcol4;
        private Telerik.WinControls.UI.RadLabel labelrow5;
        private System.Windows.Forms.Label labelcol1;
        private Telerik.WinControls.UI.RadLabel labelrow3;
        private Telerik.WinControls.UI.RadButton btnCopy;
        private Telerik.WinControls.UI.RadLabel labelrow7;
        private Telerik.WinControls.UI.RadLabel labelrow8;
        private Telerik.WinControls.UI.RadLabel radLabel1;
        private Telerik.WinControls.UI.RadLabel labelcol3;
        private Telerik.WinControls.UI.RadLabel labelCol3a;
        private System.Windows.Forms.ToolTip toolTip1;
    }
}
