using System.Drawing;
using System.Windows.Forms;
using Evdavik.BaseCtrl;

namespace Evdavik.Distribution
{
   partial class EditorDreieckRest
   {
      internal Label cur1;
      internal DoubleBox hoehe;
      internal Label LHoehe;
      internal DoubleBox Min;
      internal Label LMin;
      internal Label cur2;
      internal DoubleBox Max;
      internal Label LMax;
      internal Label cur3;
      internal Label LRest;
      internal PercentBox Rest;
      internal Label cur4;
      private TableLayoutPanel tableLayoutPanel1;
      private ErrorProvider errorProvider1;
      private System.ComponentModel.IContainer components = null;

      protected override void Dispose(bool disposing)
      {
         if (disposing && (components != null))
         {
            components.Dispose();
         }
         base.Dispose(disposing);
      }

      #region Component Designer generated code

      private void InitializeComponent()
      {
         this.components = new System.ComponentModel.Container();
         this.cur1 = new Label();
         this.hoehe = new DoubleBox();
         this.errorProvider1 = new ErrorProvider(this.components);
         this.LHoehe = new Label();
         this.Min = new DoubleBox();
         this.LMin = new Label();
         this.cur2 = new Label();
         this.Max = new DoubleBox();
         this.LMax = new Label();
         this.cur3 = new Label();
         this.LRest = new Label();
         this.Rest = new PercentBox();
         this.cur4 = new Label();
         this.tableLayoutPanel1 = new TableLayoutPanel();
         ((System.ComponentModel.ISupportInitialize)(this.errorProvider1)).BeginInit();
         this.tableLayoutPanel1.SuspendLayout();
         this.SuspendLayout();
         // 
         // cur1
         // 
         this.cur1.AutoSize = true;
         this.cur1.Location = new Point(231, 26);
         this.cur1.Margin = new Padding(3, 4, 3, 0);
         this.cur1.Name = "cur1";
         this.cur1.Size = new Size(13, 13);
         this.cur1.TabIndex = 47;
         this.cur1.Text = "€";
         // 
         // hoehe
         // 
         this.hoehe.Anchor = AnchorStyles.Top | AnchorStyles.Right;
         this.hoehe.EmptyStringValue = double.NaN;
         this.hoehe.ErrorProvider = this.errorProvider1;
         this.hoehe.Format = null;
         this.hoehe.Location = new Point(125, 23);
         this.hoehe.Margin = new Padding(3, 1, 3, 1);
         this.hoehe.MaxExclusive = false;
         this.hoehe.MaxValue = double.MaxValue;
         this.hoehe.MinExclusive = false;
         this.hoehe.MinValue = double.MinValue;
         this.hoehe.Name = "hoehe";
         this.hoehe.Size = new Size(100, 20);
         this.hoehe.TabIndex = 43;
         this.hoehe.TextAlign = HorizontalAlignment.Right;
         // 
         // errorProvider1
         // 
         this.errorProvider1.ContainerControl = this;
         // 
         // LHoehe
         // 
         this.LHoehe.AutoSize = true;
         this.LHoehe.BackColor = Color.Transparent;
         this.LHoehe.Location = new Point(3, 26);
         this.LHoehe.Margin = new Padding(3, 4, 3, 0);
         this.LHoehe.Name = "LHoehe";
         this.LHoehe.Size = new Size(79, 13);
         this.LHoehe.TabIndex = 46;
         this.LHoehe.Text = "häufigster Wert";
         // 
         // Min
         // 
         this.Min.Anchor = AnchorStyles.Top | AnchorStyles.Right;
         this.Min.EmptyStringValue = double.NaN;
         this.Min.ErrorProvider = this.errorProvider1;
         this.Min.Format = null;
         this.Min.Location = new Point(125, 1);
         this.Min.Margin = new Padding(3, 1, 3, 1);
         this.Min.MaxExclusive = false;
         this.Min.MaxValue = double.MaxValue;
         this.Min.MinExclusive = false;
         this.Min.MinValue = double.MinValue;
         this.Min.Name = "Min";
         this.Min.Size = new Size(100, 20);
         this.Min.TabIndex = 42;
         this.Min.TextAlign = HorizontalAlignment.Right;
         // 
         // LMin
         // 
         this.LMin.AutoSize = true;
         this.LMin.Location = new Point(3, 4);
         this.LMin.Margin = new Padding(3, 4, 3, 0);
         this.LMin.Name = "LMin";
         this.LMin.Size = new Size(98, 13);
         this.LMin.TabIndex = 48;
         this.LMin.Text = "kleinster Wert (Min)";
         this.LMin.TextAlign = ContentAlignment.MiddleLeft;
         // 
         // cur2
         // 
         this.cur2.AutoSize = true;
         this.cur2.Location = new Point(231, 4);
         this.cur2.Margin = new Padding(3, 4, 3, 0);
         this.cur2.Name = "cur2";
         this.cur2.Size = new Size(13, 13);
         this.cur2.TabIndex = 52;
         this.cur2.Text = "€";
         // 
         // Max
         // 
         this.Max.Anchor = AnchorStyles.Top | AnchorStyles.Right;
         this.Max.EmptyStringValue = double.NaN;
         this.Max.ErrorProvider = this.errorProvider1;
         this.Max.Format = null;
         this.Max.Location = new Point(125, 45);
         this.Max.Margin = new Padding(3, 1, 3, 1);
         this.Max.MaxExclusive = false;
         this.Max.MaxValue = double.MaxValue;
         this.Max.MinExclusive = false;
         this.Max.MinValue = double.MinValue;
         this.Max.Name = "Max";
         this.Max.Size = new Size(100, 20);
         this.Max.TabIndex = 44;
         this.Max.TextAlign = HorizontalAlignment.Right;
         // 
         // LMax
         // 
         this.LMax.AutoSize = true;
         this.LMax.Location = new Point(3, 48);
         this.LMax.Margin = new Padding(3, 4, 3, 0);
         this.LMax.Name = "LMax";
         this.LMax.Size = new Size(95, 13);
         this.LMax.TabIndex = 49;
         this.LMax.Text = "größter Wert (Max)";
         this.LMax.TextAlign = ContentAlignment.MiddleLeft;
         // 
         // cur3
         // 
         this.cur3.AutoSize = true;
         this.cur3.Location = new Point(231, 48);
         this.cur3.Margin = new Padding(3, 4, 3, 0);
         this.cur3.Name = "cur3";
         this.cur3.Size = new Size(13, 13);
         this.cur3.TabIndex = 53;
         this.cur3.Text = "€";
         // 
         // LRest
         // 
         this.LRest.AutoSize = true;
         this.LRest.Location = new Point(3, 70);
         this.LRest.Margin = new Padding(3, 4, 3, 0);
         this.LRest.Name = "LRest";
         this.LRest.Size = new Size(116, 13);
         this.LRest.TabIndex = 50;
         this.LRest.Text = "Restwahrscheinlichkeit";
         this.LRest.TextAlign = ContentAlignment.MiddleLeft;
         // 
         // Rest
         // 
         this.Rest.Anchor = AnchorStyles.Top | AnchorStyles.Right;
         this.Rest.EmptyStringValue = double.NaN;
         this.Rest.ErrorProvider = this.errorProvider1;
         this.Rest.Format = null;
         this.Rest.Location = new Point(191, 67);
         this.Rest.Margin = new Padding(3, 1, 3, 1);
         this.Rest.MaxExclusive = false;
         this.Rest.MaxValue = 50D;
         this.Rest.MinExclusive = false;
         this.Rest.MinValue = 0D;
         this.Rest.Name = "Rest";
         this.Rest.Size = new Size(34, 20);
         this.Rest.TabIndex = 45;
         this.Rest.TextAlign = HorizontalAlignment.Right;
         // 
         // cur4
         // 
         this.cur4.AutoSize = true;
         this.cur4.Location = new Point(231, 70);
         this.cur4.Margin = new Padding(3, 4, 3, 0);
         this.cur4.Name = "cur4";
         this.cur4.Size = new Size(15, 13);
         this.cur4.TabIndex = 51;
         this.cur4.Text = "%";
         // 
         // tableLayoutPanel1
         // 
         this.tableLayoutPanel1.AutoSize = true;
         this.tableLayoutPanel1.AutoSizeMode = AutoSizeMode.GrowAndShrink;
         this.tableLayoutPanel1.ColumnCount = 3;
         this.tableLayoutPanel1.ColumnStyles.Add(new ColumnStyle());
         this.tableLayoutPanel1.ColumnStyles.Add(new ColumnStyle());
         this.tableLayoutPanel1.ColumnStyles.Add(new ColumnStyle());
         this.tableLayoutPanel1.Controls.Add(this.LMin, 0, 0);
         this.tableLayoutPanel1.Controls.Add(this.cur4, 2, 3);
         this.tableLayoutPanel1.Controls.Add(this.cur3, 2, 2);
         this.tableLayoutPanel1.Controls.Add(this.cur1, 2, 1);
         this.tableLayoutPanel1.Controls.Add(this.LHoehe, 0, 1);
         this.tableLayoutPanel1.Controls.Add(this.cur2, 2, 0);
         this.tableLayoutPanel1.Controls.Add(this.hoehe, 1, 1);
         this.tableLayoutPanel1.Controls.Add(this.Max, 1, 2);
         this.tableLayoutPanel1.Controls.Add(this.Rest, 1, 3);
         this.tableLayoutPanel1.Controls.Add(this.LMax, 0, 2);
         this.tableLayoutPanel1.Controls.Add(this.Min, 1, 0);
         this.tableLayoutPanel1.Controls.Add(this.LRest, 0, 3);
         this.tableLayoutPanel1.Location = new Point(0, 0);
         this.tableLayoutPanel1.Name = "tableLayoutPanel1";
         this.tableLayoutPanel1.RowCount = 4;
         this.tableLayoutPanel1.RowStyles.Add(new RowStyle());
         this.tableLayoutPanel1.RowStyles.Add(new RowStyle());
         this.tableLayoutPanel1.RowStyles.Add(new RowStyle());
         this.tableLayoutPanel1.RowStyles.Add(new RowStyle());
         this.tableLayoutPanel1.Size = new Size(249, 88);
         this.tableLayoutPanel1.TabIndex = 54;
         // 
         // EditorDreieckRest
         // 
         this.AutoScaleDimensions = new SizeF(6F, 13F);
         this.AutoScaleMode = AutoScaleMode.Font;
         this.AutoSize = true;
         this.AutoSizeMode = AutoSizeMode.GrowAndShrink;
         this.Controls.Add(this.tableLayoutPanel1);
         this.Name = "EditorDreieckRest";
         this.Size = new Size(252, 91);
         ((System.ComponentModel.ISupportInitialize)(this.errorProvider1)).EndInit();
         this.tableLayoutPanel1.ResumeLayout(false);
         this.tableLayoutPanel1.PerformLayout();
         this.ResumeLayout(false);
         this.PerformLayout();
      }

      #endregion
   }
}
