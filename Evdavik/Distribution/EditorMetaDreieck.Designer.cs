using System.Drawing;
using System.Windows.Forms;

namespace Evdavik.Distribution
{
   partial class EditorMetaDreieck
   {
      internal Label cur1;
      internal CabinetTextControl Mod;
      internal Label LMod;
      internal CabinetTextControl Min;
      internal Label LMin;
      internal Label cur2;
      internal CabinetTextControl Max;
      internal Label LMax;
      internal Label cur3;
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
         this.Mod = new CabinetTextControl();
         this.errorProvider1 = new ErrorProvider(this.components);
         this.LMod = new Label();
         this.Min = new CabinetTextControl();
         this.LMin = new Label();
         this.cur2 = new Label();
         this.Max = new CabinetTextControl();
         this.LMax = new Label();
         this.cur3 = new Label();
         this.tableLayoutPanel1 = new TableLayoutPanel();
         ((System.ComponentModel.ISupportInitialize)(this.errorProvider1)).BeginInit();
         this.tableLayoutPanel1.SuspendLayout();
         this.SuspendLayout();
         // 
         // cur1
         // 
         this.cur1.AutoSize = true;
         this.cur1.Location = new Point(213, 26);
         this.cur1.Margin = new Padding(3, 4, 3, 0);
         this.cur1.Name = "cur1";
         this.cur1.Size = new Size(13, 13);
         this.cur1.TabIndex = 47;
         this.cur1.Text = "€";
         // 
         // Mod
         // 
         this.Mod.Anchor = AnchorStyles.Top | AnchorStyles.Right;
         this.Mod.Location = new Point(107, 23);
         this.Mod.Margin = new Padding(3, 1, 3, 1);
         this.Mod.Name = "hoehe";
         this.Mod.Size = new Size(100, 20);
         this.Mod.TabIndex = 43;
         // 
         // errorProvider1
         // 
         this.errorProvider1.ContainerControl = this;
         // 
         // LMod
         // 
         this.LMod.AutoSize = true;
         this.LMod.BackColor = Color.Transparent;
         this.LMod.Location = new Point(3, 26);
         this.LMod.Margin = new Padding(3, 4, 3, 0);
         this.LMod.Name = "LHoehe";
         this.LMod.Size = new Size(79, 13);
         this.LMod.TabIndex = 46;
         this.LMod.Text = "häufigster Wert";
         // 
         // Min
         // 
         this.Min.Anchor = AnchorStyles.Top | AnchorStyles.Right;
         this.Min.Location = new Point(107, 1);
         this.Min.Margin = new Padding(3, 1, 3, 1);
         this.Min.Name = "Min";
         this.Min.Size = new Size(100, 20);
         this.Min.TabIndex = 42;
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
         this.cur2.Location = new Point(213, 4);
         this.cur2.Margin = new Padding(3, 4, 3, 0);
         this.cur2.Name = "cur2";
         this.cur2.Size = new Size(13, 13);
         this.cur2.TabIndex = 52;
         this.cur2.Text = "€";
         // 
         // Max
         // 
         this.Max.Anchor = AnchorStyles.Top | AnchorStyles.Right;
         this.Max.Location = new Point(107, 45);
         this.Max.Margin = new Padding(3, 1, 3, 1);
         this.Max.Name = "Max";
         this.Max.Size = new Size(100, 20);
         this.Max.TabIndex = 44;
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
         this.cur3.Location = new Point(213, 48);
         this.cur3.Margin = new Padding(3, 4, 3, 0);
         this.cur3.Name = "cur3";
         this.cur3.Size = new Size(13, 13);
         this.cur3.TabIndex = 53;
         this.cur3.Text = "€";
         // 
         // tableLayoutPanel1
         // 
         this.tableLayoutPanel1.AutoSize = true;
         this.tableLayoutPanel1.AutoSizeMode = AutoSizeMode.GrowAndShrink;
         this.tableLayoutPanel1.ColumnCount = 3;
         this.tableLayoutPanel1.ColumnStyles.Add(new ColumnStyle());
         this.tableLayoutPanel1.ColumnStyles.Add(new ColumnStyle());
         this.tableLayoutPanel1.ColumnStyles.Add(new ColumnStyle(SizeType.Absolute, 20F));
         this.tableLayoutPanel1.Controls.Add(this.LMin, 0, 0);
         this.tableLayoutPanel1.Controls.Add(this.cur3, 2, 2);
         this.tableLayoutPanel1.Controls.Add(this.cur1, 2, 1);
         this.tableLayoutPanel1.Controls.Add(this.LMod, 0, 1);
         this.tableLayoutPanel1.Controls.Add(this.cur2, 2, 0);
         this.tableLayoutPanel1.Controls.Add(this.Mod, 1, 1);
         this.tableLayoutPanel1.Controls.Add(this.Max, 1, 2);
         this.tableLayoutPanel1.Controls.Add(this.LMax, 0, 2);
         this.tableLayoutPanel1.Controls.Add(this.Min, 1, 0);
         this.tableLayoutPanel1.Location = new Point(0, 0);
         this.tableLayoutPanel1.Name = "tableLayoutPanel1";
         this.tableLayoutPanel1.RowCount = 3;
         this.tableLayoutPanel1.RowStyles.Add(new RowStyle());
         this.tableLayoutPanel1.RowStyles.Add(new RowStyle());
         this.tableLayoutPanel1.RowStyles.Add(new RowStyle());
         this.tableLayoutPanel1.Size = new Size(230, 66);
         this.tableLayoutPanel1.TabIndex = 54;
         // 
         // EditorMetaDreieck
         // 
         this.AutoScaleDimensions = new SizeF(6F, 13F);
         this.AutoScaleMode = AutoScaleMode.Font;
         this.AutoSize = true;
         this.AutoSizeMode = AutoSizeMode.GrowAndShrink;
         this.Controls.Add(this.tableLayoutPanel1);
         this.Name = "EditorDreieck";
         this.Size = new Size(233, 69);
         ((System.ComponentModel.ISupportInitialize)(this.errorProvider1)).EndInit();
         this.tableLayoutPanel1.ResumeLayout(false);
         this.tableLayoutPanel1.PerformLayout();
         this.ResumeLayout(false);
         this.PerformLayout();
      }

      #endregion
   }
}
