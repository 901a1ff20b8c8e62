using Evdavik.BaseCtrl;
using Evdavik.GlobalRes;

namespace Evdavik.Distribution
{
    partial class EditorUniform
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
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.cur2 = new System.Windows.Forms.Label();
            this.percent1 = new System.Windows.Forms.Label();
            this.Absolute = new Evdavik.BaseCtrl.DoubleBox();
            this.cur4 = new System.Windows.Forms.Label();
            this.Label6 = new System.Windows.Forms.Label();
            this.Max = new Evdavik.BaseCtrl.DoubleBox();
            this.RadioMiddle = new System.Windows.Forms.RadioButton();
            this.Relative = new Evdavik.BaseCtrl.PercentBox();
            this.hoehe = new Evdavik.BaseCtrl.DoubleBox();
            this.cur3 = new System.Windows.Forms.Label();
            this.RadioAbsolute = new System.Windows.Forms.RadioButton();
            this.Min = new Evdavik.BaseCtrl.DoubleBox();
            this.cur1 = new System.Windows.Forms.Label();
            this.RadioInterval = new System.Windows.Forms.RadioButton();
            this.RadioRelative = new System.Windows.Forms.RadioButton();
            this.Label3 = new System.Windows.Forms.Label();
            this.tableLayoutPanel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // tableLayoutPanel1
            // 
            this.tableLayoutPanel1.AutoSize = true;
            this.tableLayoutPanel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.tableLayoutPanel1.ColumnCount = 7;
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
            this.tableLayoutPanel1.Controls.Add(this.cur2, 6, 0);
            this.tableLayoutPanel1.Controls.Add(this.percent1, 6, 1);
            this.tableLayoutPanel1.Controls.Add(this.Absolute, 5, 0);
            this.tableLayoutPanel1.Controls.Add(this.cur4, 6, 2);
            this.tableLayoutPanel1.Controls.Add(this.Label6, 3, 2);
            this.tableLayoutPanel1.Controls.Add(this.Max, 5, 2);
            this.tableLayoutPanel1.Controls.Add(this.RadioMiddle, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.Relative, 5, 1);
            this.tableLayoutPanel1.Controls.Add(this.hoehe, 1, 0);
            this.tableLayoutPanel1.Controls.Add(this.cur3, 2, 2);
            this.tableLayoutPanel1.Controls.Add(this.RadioAbsolute, 4, 0);
            this.tableLayoutPanel1.Controls.Add(this.Min, 1, 2);
            this.tableLayoutPanel1.Controls.Add(this.cur1, 2, 0);
            this.tableLayoutPanel1.Controls.Add(this.RadioInterval, 0, 2);
            this.tableLayoutPanel1.Controls.Add(this.RadioRelative, 4, 1);
            this.tableLayoutPanel1.Controls.Add(this.Label3, 3, 0);
            this.tableLayoutPanel1.Location = new System.Drawing.Point(0, 0);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            this.tableLayoutPanel1.RowCount = 3;
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.tableLayoutPanel1.Size = new System.Drawing.Size(374, 67);
            this.tableLayoutPanel1.TabIndex = 0;
            // 
            // cur2
            // 
            this.cur2.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)));
            this.cur2.AutoSize = true;
            this.cur2.Location = new System.Drawing.Point(356, 0);
            this.cur2.Name = "cur2";
            this.cur2.Size = new System.Drawing.Size(13, 22);
            this.cur2.TabIndex = 33;
            this.cur2.Text = "€";
            this.cur2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // percent1
            // 
            this.percent1.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)));
            this.percent1.AutoSize = true;
            this.percent1.Location = new System.Drawing.Point(356, 22);
            this.percent1.Name = "percent1";
            this.percent1.Size = new System.Drawing.Size(15, 22);
            this.percent1.TabIndex = 35;
            this.percent1.Text = "%";
            this.percent1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // Absolute
            // 
            this.Absolute.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)));
            this.Absolute.EmptyStringValue = double.NaN;
            this.Absolute.ErrorProvider = null;
            this.Absolute.Format = null;
            this.Absolute.Location = new System.Drawing.Point(268, 1);
            this.Absolute.Margin = new System.Windows.Forms.Padding(3, 1, 3, 1);
            this.Absolute.MaxExclusive = false;
            this.Absolute.MaxValue = 1.7976931348623157E+308D;
            this.Absolute.MinExclusive = false;
            this.Absolute.MinValue = -1.7976931348623157E+308D;
            this.Absolute.Name = "Absolute";
            this.Absolute.Size = new System.Drawing.Size(82, 20);
            this.Absolute.TabIndex = 3;
            this.Absolute.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            this.Absolute.ValueValidated += new Evdavik.BaseCtrl.DoubleBox.ValueValidatedEventHandler(this.Absolute_ValueValidated);
            // 
            // cur4
            // 
            this.cur4.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)));
            this.cur4.AutoSize = true;
            this.cur4.Location = new System.Drawing.Point(356, 44);
            this.cur4.Name = "cur4";
            this.cur4.Size = new System.Drawing.Size(13, 23);
            this.cur4.TabIndex = 51;
            this.cur4.Text = "€";
            this.cur4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // Label6
            // 
            this.Label6.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)));
            this.Label6.AutoSize = true;
            this.Label6.Location = new System.Drawing.Point(222, 44);
            this.Label6.Name = "Label6";
            this.Label6.Size = new System.Drawing.Size(20, 23);
            this.Label6.TabIndex = 52;
            this.Label6.Text = "bis";
            this.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // Max
            // 
            this.Max.EmptyStringValue = double.NaN;
            this.Max.ErrorProvider = null;
            this.Max.Format = null;
            this.Max.Location = new System.Drawing.Point(268, 45);
            this.Max.Margin = new System.Windows.Forms.Padding(3, 1, 3, 1);
            this.Max.MaxExclusive = false;
            this.Max.MaxValue = 1.7976931348623157E+308D;
            this.Max.MinExclusive = false;
            this.Max.MinValue = -1.7976931348623157E+308D;
            this.Max.Name = "Max";
            this.Max.Size = new System.Drawing.Size(82, 20);
            this.Max.TabIndex = 47;
            this.Max.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            this.Max.ValueValidated += new Evdavik.BaseCtrl.DoubleBox.ValueValidatedEventHandler(this.Max_ValueValidated);
            // 
            // RadioMiddle
            // 
            this.RadioMiddle.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)));
            this.RadioMiddle.AutoCheck = false;
            this.RadioMiddle.AutoSize = true;
            this.RadioMiddle.Location = new System.Drawing.Point(3, 3);
            this.RadioMiddle.Name = "RadioMiddle";
            this.tableLayoutPanel1.SetRowSpan(this.RadioMiddle, 2);
            this.RadioMiddle.Size = new System.Drawing.Size(88, 38);
            this.RadioMiddle.TabIndex = 42;
            this.RadioMiddle.Text = "Mittlere Höhe";
            this.RadioMiddle.Click += new System.EventHandler(this.RadioMiddle_Click);
            // 
            // Relative
            // 
            this.Relative.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)));
            this.Relative.EmptyStringValue = double.NaN;
            this.Relative.ErrorProvider = null;
            this.Relative.Format = null;
            this.Relative.Location = new System.Drawing.Point(268, 23);
            this.Relative.Margin = new System.Windows.Forms.Padding(3, 1, 3, 1);
            this.Relative.MaxExclusive = false;
            this.Relative.MaxValue = 1.7976931348623157E+308D;
            this.Relative.MinExclusive = false;
            this.Relative.MinValue = -1.7976931348623157E+308D;
            this.Relative.Name = "Relative";
            this.Relative.Size = new System.Drawing.Size(82, 20);
            this.Relative.TabIndex = 4;
            this.Relative.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            this.Relative.ValueValidated += new Evdavik.BaseCtrl.DoubleBox.ValueValidatedEventHandler(this.Relative_ValueValidated);
            // 
            // hoehe
            // 
            this.hoehe.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)));
            this.hoehe.EmptyStringValue = double.NaN;
            this.hoehe.ErrorProvider = null;
            this.hoehe.Format = null;
            this.hoehe.Location = new System.Drawing.Point(97, 10);
            this.hoehe.Margin = new System.Windows.Forms.Padding(3, 10, 3, 1);
            this.hoehe.MaxExclusive = false;
            this.hoehe.MaxValue = 1.7976931348623157E+308D;
            this.hoehe.MinExclusive = false;
            this.hoehe.MinValue = -1.7976931348623157E+308D;
            this.hoehe.Name = "hoehe";
            this.tableLayoutPanel1.SetRowSpan(this.hoehe, 2);
            this.hoehe.Size = new System.Drawing.Size(100, 20);
            this.hoehe.TabIndex = 44;
            this.hoehe.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            this.hoehe.ValueValidated += new Evdavik.BaseCtrl.DoubleBox.ValueValidatedEventHandler(this.hoehe_ValueValidated);
            // 
            // cur3
            // 
            this.cur3.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)));
            this.cur3.AutoSize = true;
            this.cur3.Location = new System.Drawing.Point(203, 44);
            this.cur3.Name = "cur3";
            this.cur3.Size = new System.Drawing.Size(13, 23);
            this.cur3.TabIndex = 50;
            this.cur3.Text = "€";
            this.cur3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // RadioAbsolute
            // 
            this.RadioAbsolute.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)));
            this.RadioAbsolute.AutoCheck = false;
            this.RadioAbsolute.AutoSize = true;
            this.RadioAbsolute.Location = new System.Drawing.Point(248, 3);
            this.RadioAbsolute.Name = "RadioAbsolute";
            this.RadioAbsolute.Size = new System.Drawing.Size(14, 16);
            this.RadioAbsolute.TabIndex = 1;
            this.RadioAbsolute.Click += new System.EventHandler(this.RadioAbsolute_Click);
            // 
            // Min
            // 
            this.Min.EmptyStringValue = double.NaN;
            this.Min.ErrorProvider = null;
            this.Min.Format = null;
            this.Min.Location = new System.Drawing.Point(97, 45);
            this.Min.Margin = new System.Windows.Forms.Padding(3, 1, 3, 1);
            this.Min.MaxExclusive = false;
            this.Min.MaxValue = 1.7976931348623157E+308D;
            this.Min.MinExclusive = false;
            this.Min.MinValue = -1.7976931348623157E+308D;
            this.Min.Name = "Min";
            this.Min.Size = new System.Drawing.Size(100, 20);
            this.Min.TabIndex = 46;
            this.Min.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            this.Min.ValueValidated += new Evdavik.BaseCtrl.DoubleBox.ValueValidatedEventHandler(this.Min_ValueValidated);
            // 
            // cur1
            // 
            this.cur1.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)));
            this.cur1.AutoSize = true;
            this.cur1.Location = new System.Drawing.Point(203, 0);
            this.cur1.Name = "cur1";
            this.tableLayoutPanel1.SetRowSpan(this.cur1, 2);
            this.cur1.Size = new System.Drawing.Size(13, 44);
            this.cur1.TabIndex = 48;
            this.cur1.Text = "€";
            this.cur1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // RadioInterval
            // 
            this.RadioInterval.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)));
            this.RadioInterval.AutoCheck = false;
            this.RadioInterval.AutoSize = true;
            this.RadioInterval.Location = new System.Drawing.Point(3, 47);
            this.RadioInterval.Name = "RadioInterval";
            this.RadioInterval.Size = new System.Drawing.Size(83, 17);
            this.RadioInterval.TabIndex = 43;
            this.RadioInterval.Text = "Intervall von";
            this.RadioInterval.CheckedChanged += new System.EventHandler(this.RadioInterval_CheckedChanged);
            this.RadioInterval.Click += new System.EventHandler(this.RadioInterval_Click);
            // 
            // RadioRelative
            // 
            this.RadioRelative.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)));
            this.RadioRelative.AutoCheck = false;
            this.RadioRelative.AutoSize = true;
            this.RadioRelative.Location = new System.Drawing.Point(248, 25);
            this.RadioRelative.Name = "RadioRelative";
            this.RadioRelative.Size = new System.Drawing.Size(14, 16);
            this.RadioRelative.TabIndex = 2;
            this.RadioRelative.CheckedChanged += new System.EventHandler(this.RadioRelative_CheckedChanged);
            this.RadioRelative.Click += new System.EventHandler(this.RadioRelative_Click);
            // 
            // Label3
            // 
            this.Label3.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)));
            this.Label3.AutoSize = true;
            this.Label3.Location = new System.Drawing.Point(222, 0);
            this.Label3.Name = "Label3";
            this.tableLayoutPanel1.SetRowSpan(this.Label3, 2);
            this.Label3.Size = new System.Drawing.Size(13, 44);
            this.Label3.TabIndex = 49;
            this.Label3.Text = "±";
            this.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // EditorUniform
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.AutoSize = true;
            this.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.Controls.Add(this.tableLayoutPanel1);
            this.Name = "EditorUniform";
            this.Size = new System.Drawing.Size(377, 70);
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel1;
        internal System.Windows.Forms.Label percent1;
        internal DoubleBox Absolute;
        internal System.Windows.Forms.Label cur4;
        internal System.Windows.Forms.Label Label6;
        internal DoubleBox Max;
        internal System.Windows.Forms.RadioButton RadioMiddle;
        internal PercentBox Relative;
        internal DoubleBox hoehe;
        internal System.Windows.Forms.Label cur3;
        internal System.Windows.Forms.RadioButton RadioAbsolute;
        internal DoubleBox Min;
        internal System.Windows.Forms.Label cur1;
        internal System.Windows.Forms.RadioButton RadioInterval;
        internal System.Windows.Forms.RadioButton RadioRelative;
        internal System.Windows.Forms.Label Label3;
        internal System.Windows.Forms.Label cur2;
    }
}
