/*
 * Provides an editor control with one numeric box for the single value of IllustrateFix, a caption
 * label and a currency label in a one-row table. The constructor builds the controls, sets the
 * caption from the localized strings and then registers the binding of the box to the property
 * "hoehe" with cur1 as its currency label.
 */
namespace Evdavik.Distribution
{
    #region

    using System;
    using System.ComponentModel;
    using System.Windows.Forms;
    using teldarel.common;
    using Evdavik.BaseCtrl;
    using Evdavik.GlobalRes;

    #endregion

    public class EditorFix : EditControl
    {
        #region Constructors and Destructors

        public EditorFix()
        {
            this.InitializeComponent();

            // Must follow InitializeComponent, since LHoehe is created there and would still be
            // null before it.
            this.OnCultureChanged();

            this.m_binder = new FormattedBinder(typeof(IllustrateFix));
            this.m_binder.AddBinding(this.hoehe, "hoehe", this.cur1, "currency");
        }

        #endregion

        protected override void OnCultureChanged()
        {
            this.LHoehe.Text = Localized.Strings["Szenario.Hoehe"];
        }

        protected override void OnLoad(EventArgs e)
        {
            base.OnLoad(e);
            // Forces a layout pass after loading so the auto-sized table is measured with the
            // localized caption.
            this.PerformLayout();
        }

        /// <summary>
        ///     Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // InitializeComponent here never creates a container, so components stays null and
            // only the base dispose runs.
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
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.cur1 = new System.Windows.Forms.Label();
            this.LHoehe = new System.Windows.Forms.Label();
            this.hoehe = new Evdavik.BaseCtrl.DoubleBox();
            this.tableLayoutPanel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // tableLayoutPanel1
            // 
            this.tableLayoutPanel1.AutoSize = true;
            this.tableLayoutPanel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.tableLayoutPanel1.ColumnCount = 3;
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
            this.tableLayoutPanel1.Controls.Add(this.cur1, 2, 0);
            this.tableLayoutPanel1.Controls.Add(this.LHoehe, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.hoehe, 1, 0);
            this.tableLayoutPanel1.Location = new System.Drawing.Point(0, 0);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            this.tableLayoutPanel1.RowCount = 1;
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.tableLayoutPanel1.Size = new System.Drawing.Size(164, 22);
            this.tableLayoutPanel1.TabIndex = 0;
            // 
            // cur1
            // 
            this.cur1.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.cur1.AutoSize = true;
            this.cur1.Location = new System.Drawing.Point(148, 4);
            this.cur1.Name = "cur1";
            this.cur1.Size = new System.Drawing.Size(13, 13);
            this.cur1.TabIndex = 30;
            this.cur1.Text = "€";
            this.cur1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // LHoehe
            // 
            this.LHoehe.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.LHoehe.AutoSize = true;
            this.LHoehe.BackColor = System.Drawing.Color.Transparent;
            this.LHoehe.Location = new System.Drawing.Point(3, 4);
            this.LHoehe.Name = "LHoehe";
            this.LHoehe.Size = new System.Drawing.Size(33, 13);
            this.LHoehe.TabIndex = 28;
            this.LHoehe.Text = "Höhe";
            this.LHoehe.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // hoehe
            // 
            this.hoehe.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)
                       | System.Windows.Forms.AnchorStyles.Right)));
            this.hoehe.EmptyStringValue = double.NaN;
            this.hoehe.ErrorProvider = null;
            this.hoehe.Format = null;
            this.hoehe.Location = new System.Drawing.Point(42, 1);
            this.hoehe.Margin = new System.Windows.Forms.Padding(3, 1, 3, 1);
            this.hoehe.MaxExclusive = false;
            this.hoehe.MaxValue = double.MaxValue;
            this.hoehe.MinExclusive = false;
            this.hoehe.MinValue = double.MinValue;
            this.hoehe.Name = "hoehe";
            this.hoehe.Size = new System.Drawing.Size(100, 20);
            this.hoehe.TabIndex = 29;
            this.hoehe.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            // 
            // EditorFix
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.AutoSize = true;
            this.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.Controls.Add(this.tableLayoutPanel1);
            this.Name = "EditorFix";
            this.Size = new System.Drawing.Size(167, 25);
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private TableLayoutPanel tableLayoutPanel1;
        internal Label cur1;
        internal Label LHoehe;
        internal DoubleBox hoehe;
        private IContainer components = null;

        #endregion
    }
}
