/*
 * Provides an editor control with three numeric boxes for the smallest, most frequent and largest
 * value of IllustrateDreieck, each followed by a currency label, laid out in a three-row table.
 * The constructor builds the controls, fills the captions with localized texts, then creates the
 * binder for IllustrateDreieck and registers one binding per box. Captions are reloaded whenever
 * OnCultureChanged runs.
 */
namespace Evdavik.Distribution
{
    #region

    using System;
    using System.ComponentModel;
    using System.Drawing;
    using System.Windows.Forms;
    using teldarel.common;
    using Evdavik.BaseCtrl;
    using Evdavik.GlobalRes;

    #endregion

    public class EditorDreieck : EditControl
    {
        #region Constructors and Destructors

        public EditorDreieck()
        {
            this.InitializeComponent();

            // Runs after InitializeComponent because it writes to labels created there; the
            // designer texts are replaced by these localized strings.
            this.OnCultureChanged();

            this.m_binder = new FormattedBinder(typeof(IllustrateDreieck));
            // Each binding names a property of IllustrateDreieck and the label passed beside the
            // box; the middle box hoehe is bound to "Mod", not to a property named after the box.
            this.m_binder.AddBinding(this.Min, "Min", this.cur1, "currency");
            this.m_binder.AddBinding(this.hoehe, "Mod", this.cur2, "currency");
            this.m_binder.AddBinding(this.Max, "Max", this.cur3, "currency");
        }

        #endregion

        protected override void OnCultureChanged()
        {
            LocalizedStrings t = Localized.Strings;
            this.LMin.Text = t["Szenario.Dreieck.Min"];
            this.LMax.Text = t["Szenario.Dreieck.Max"];
            this.LHoehe.Text = t["Szenario.Dreieck.Hoehe"];
        }

        protected override void OnLoad(EventArgs e)
        {
            base.OnLoad(e);
            // Forces a layout pass after loading so the auto-sized table is measured again with
            // the texts set by OnCultureChanged.
            this.PerformLayout();
        }

        /// <summary>
        ///     Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // components holds errorProvider1, so disposing it also disposes the error provider
            // shared by the three boxes.
            if (disposing && (this.components != null))
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        ///     Required method for Designer support - do not modify
        ///     the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.cur1 = new System.Windows.Forms.Label();
            this.hoehe = new Evdavik.BaseCtrl.DoubleBox();
            this.errorProvider1 = new System.Windows.Forms.ErrorProvider(this.components);
            this.LHoehe = new System.Windows.Forms.Label();
            this.Min = new Evdavik.BaseCtrl.DoubleBox();
            this.LMin = new System.Windows.Forms.Label();
            this.cur2 = new System.Windows.Forms.Label();
            this.Max = new Evdavik.BaseCtrl.DoubleBox();
            this.LMax = new System.Windows.Forms.Label();
            this.cur3 = new System.Windows.Forms.Label();
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider1)).BeginInit();
            this.tableLayoutPanel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // cur1
            // 
            this.cur1.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.cur1.AutoSize = true;
            this.cur1.Location = new System.Drawing.Point(213, 28);
            this.cur1.Margin = new System.Windows.Forms.Padding(3, 4, 3, 0);
            this.cur1.Name = "cur1";
            this.cur1.Size = new System.Drawing.Size(13, 13);
            this.cur1.TabIndex = 47;
            this.cur1.Text = "€";
            // 
            // hoehe
            // 
            this.hoehe.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)
                       | System.Windows.Forms.AnchorStyles.Right)));
            this.hoehe.EmptyStringValue = double.NaN;
            this.hoehe.ErrorProvider = this.errorProvider1;
            this.hoehe.Format = null;
            this.hoehe.Location = new System.Drawing.Point(107, 23);
            this.hoehe.Margin = new System.Windows.Forms.Padding(3, 1, 3, 1);
            this.hoehe.MaxExclusive = false;
            this.hoehe.MaxValue = double.MaxValue;
            this.hoehe.MinExclusive = false;
            this.hoehe.MinValue = double.MinValue;
            this.hoehe.Name = "hoehe";
            this.hoehe.Size = new System.Drawing.Size(100, 20);
            this.hoehe.TabIndex = 43;
            this.hoehe.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            // 
            // errorProvider1
            // 
            this.errorProvider1.ContainerControl = this;
            // 
            // LHoehe
            // 
            this.LHoehe.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.LHoehe.AutoSize = true;
            this.LHoehe.BackColor = System.Drawing.Color.Transparent;
            this.LHoehe.Location = new System.Drawing.Point(3, 28);
            this.LHoehe.Margin = new System.Windows.Forms.Padding(3, 4, 3, 0);
            this.LHoehe.Name = "LHoehe";
            this.LHoehe.Size = new System.Drawing.Size(79, 13);
            this.LHoehe.TabIndex = 46;
            this.LHoehe.Text = "häufigster Wert";
            // 
            // Min
            // 
            this.Min.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)
                       | System.Windows.Forms.AnchorStyles.Right)));
            this.Min.EmptyStringValue = double.NaN;
            this.Min.ErrorProvider = this.errorProvider1;
            this.Min.Format = null;
            this.Min.Location = new System.Drawing.Point(107, 1);
            this.Min.Margin = new System.Windows.Forms.Padding(3, 1, 3, 1);
            this.Min.MaxExclusive = false;
            this.Min.MaxValue = double.MaxValue;
            this.Min.MinExclusive = false;
            this.Min.MinValue = double.MinValue;
            this.Min.Name = "Min";
            this.Min.Size = new System.Drawing.Size(100, 20);
            this.Min.TabIndex = 42;
            this.Min.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            // 
            // LMin
            // 
            this.LMin.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.LMin.AutoSize = true;
            this.LMin.Location = new System.Drawing.Point(3, 6);
            this.LMin.Margin = new System.Windows.Forms.Padding(3, 4, 3, 0);
            this.LMin.Name = "LMin";
            this.LMin.Size = new System.Drawing.Size(98, 13);
            this.LMin.TabIndex = 48;
            this.LMin.Text = "kleinster Wert (Min)";
            this.LMin.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // cur2
            // 
            this.cur2.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.cur2.AutoSize = true;
            this.cur2.Location = new System.Drawing.Point(213, 6);
            this.cur2.Margin = new System.Windows.Forms.Padding(3, 4, 3, 0);
            this.cur2.Name = "cur2";
            this.cur2.Size = new System.Drawing.Size(13, 13);
            this.cur2.TabIndex = 52;
            this.cur2.Text = "€";
            // 
            // Max
            // 
            this.Max.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)
                       | System.Windows.Forms.AnchorStyles.Right)));
            this.Max.EmptyStringValue = double.NaN;
            this.Max.ErrorProvider = this.errorProvider1;
            this.Max.Format = null;
            this.Max.Location = new System.Drawing.Point(107, 45);
            this.Max.Margin = new System.Windows.Forms.Padding(3, 1, 3, 1);
            this.Max.MaxExclusive = false;
            this.Max.MaxValue = double.MaxValue;
            this.Max.MinExclusive = false;
            this.Max.MinValue = double.MinValue;
            this.Max.Name = "Max";
            this.Max.Size = new System.Drawing.Size(100, 20);
            this.Max.TabIndex = 44;
            this.Max.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            // 
            // LMax
            // 
            this.LMax.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.LMax.AutoSize = true;
            this.LMax.Location = new System.Drawing.Point(3, 50);
            this.LMax.Margin = new System.Windows.Forms.Padding(3, 4, 3, 0);
            this.LMax.Name = "LMax";
            this.LMax.Size = new System.Drawing.Size(95, 13);
            this.LMax.TabIndex = 49;
            this.LMax.Text = "größter Wert (Max)";
            this.LMax.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // cur3
            // 
            this.cur3.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.cur3.AutoSize = true;
            this.cur3.Location = new System.Drawing.Point(213, 50);
            this.cur3.Margin = new System.Windows.Forms.Padding(3, 4, 3, 0);
            this.cur3.Name = "cur3";
            this.cur3.Size = new System.Drawing.Size(13, 13);
            this.cur3.TabIndex = 53;
            this.cur3.Text = "€";
            // 
            // tableLayoutPanel1
            // 
            this.tableLayoutPanel1.AutoSize = true;
            this.tableLayoutPanel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.tableLayoutPanel1.ColumnCount = 3;
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
            this.tableLayoutPanel1.Controls.Add(this.LMin, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.cur3, 2, 2);
            this.tableLayoutPanel1.Controls.Add(this.cur1, 2, 1);
            this.tableLayoutPanel1.Controls.Add(this.LHoehe, 0, 1);
            this.tableLayoutPanel1.Controls.Add(this.cur2, 2, 0);
            this.tableLayoutPanel1.Controls.Add(this.hoehe, 1, 1);
            this.tableLayoutPanel1.Controls.Add(this.Max, 1, 2);
            this.tableLayoutPanel1.Controls.Add(this.LMax, 0, 2);
            this.tableLayoutPanel1.Controls.Add(this.Min, 1, 0);
            this.tableLayoutPanel1.Location = new System.Drawing.Point(0, 0);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            this.tableLayoutPanel1.RowCount = 3;
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.tableLayoutPanel1.Size = new System.Drawing.Size(229, 66);
            this.tableLayoutPanel1.TabIndex = 54;
            // 
            // EditorDreieck
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.AutoSize = true;
            this.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.Controls.Add(this.tableLayoutPanel1);
            this.Name = "EditorDreieck";
            this.Size = new System.Drawing.Size(232, 69);
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider1)).EndInit();
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        internal Label cur1;
        internal DoubleBox hoehe;
        internal Label LHoehe;
        internal DoubleBox Min;
        internal Label LMin;
        internal Label cur2;
        internal DoubleBox Max;
        internal Label LMax;
        internal Label cur3;
        private TableLayoutPanel tableLayoutPanel1;
        private ErrorProvider errorProvider1;
        private IContainer components = null;

        #endregion
    }
}
