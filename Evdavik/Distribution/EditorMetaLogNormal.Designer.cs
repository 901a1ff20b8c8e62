using System.Drawing;
using System.Windows.Forms;

namespace Evdavik.Distribution
{
   partial class EditorMetaLogNormal
   {
      private TableLayoutPanel tableLayoutPanel1;
      internal Label cur2;
      internal Label LHoehe;
      internal CabinetTextControl StdAbwAbsolute;
      internal Label cur1;
      internal Label LStreuung;
      internal CabinetTextControl hoehe;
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
         this.tableLayoutPanel1 = new TableLayoutPanel();
         this.cur2 = new Label();
         this.LHoehe = new Label();
         this.StdAbwAbsolute = new CabinetTextControl();
         this.cur1 = new Label();
         this.LStreuung = new Label();
         this.hoehe = new CabinetTextControl();
         this.tableLayoutPanel1.SuspendLayout();
         this.SuspendLayout();
         // 
         // tableLayoutPanel1
         // 
         this.tableLayoutPanel1.AutoSize = true;
         this.tableLayoutPanel1.AutoSizeMode = AutoSizeMode.GrowAndShrink;
         this.tableLayoutPanel1.ColumnCount = 3;
         this.tableLayoutPanel1.ColumnStyles.Add(new ColumnStyle());
         this.tableLayoutPanel1.ColumnStyles.Add(new ColumnStyle());
         this.tableLayoutPanel1.ColumnStyles.Add(new ColumnStyle());
         this.tableLayoutPanel1.Controls.Add(this.cur2, 2, 1);
         this.tableLayoutPanel1.Controls.Add(this.LHoehe, 0, 0);
         this.tableLayoutPanel1.Controls.Add(this.StdAbwAbsolute, 1, 1);
         this.tableLayoutPanel1.Controls.Add(this.cur1, 2, 0);
         this.tableLayoutPanel1.Controls.Add(this.LStreuung, 0, 1);
         this.tableLayoutPanel1.Controls.Add(this.hoehe, 1, 0);
         this.tableLayoutPanel1.Location = new Point(0, 0);
         this.tableLayoutPanel1.Name = "tableLayoutPanel1";
         this.tableLayoutPanel1.RowCount = 2;
         this.tableLayoutPanel1.RowStyles.Add(new RowStyle());
         this.tableLayoutPanel1.RowStyles.Add(new RowStyle());
         this.tableLayoutPanel1.RowStyles.Add(new RowStyle(SizeType.Absolute, 20F));
         this.tableLayoutPanel1.Size = new Size(239, 44);
         this.tableLayoutPanel1.TabIndex = 0;
         // 
         // cur2
         // 
         this.cur2.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left;
         this.cur2.AutoSize = true;
         this.cur2.Location = new Point(223, 22);
         this.cur2.Name = "cur2";
         this.cur2.Size = new Size(13, 22);
         this.cur2.TabIndex = 44;
         this.cur2.Text = "€";
         this.cur2.TextAlign = ContentAlignment.MiddleLeft;
         // 
         // LHoehe
         // 
         this.LHoehe.AutoSize = true;
         this.LHoehe.BackColor = Color.Transparent;
         this.LHoehe.Location = new Point(3, 4);
         this.LHoehe.Margin = new Padding(3, 4, 3, 0);
         this.LHoehe.Name = "LHoehe";
         this.LHoehe.Size = new Size(80, 13);
         this.LHoehe.TabIndex = 37;
         this.LHoehe.Text = "Erwartungswert";
         // 
         // StdAbwAbsolute
         // 
         this.StdAbwAbsolute.Location = new Point(117, 23);
         this.StdAbwAbsolute.Margin = new Padding(3, 1, 3, 1);
         this.StdAbwAbsolute.Name = "StdAbwAbsolute";
         this.StdAbwAbsolute.Size = new Size(100, 20);
         this.StdAbwAbsolute.TabIndex = 43;
         // 
         // cur1
         // 
         this.cur1.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left;
         this.cur1.AutoSize = true;
         this.cur1.Location = new Point(223, 0);
         this.cur1.Name = "cur1";
         this.cur1.Size = new Size(13, 22);
         this.cur1.TabIndex = 39;
         this.cur1.Text = "€";
         this.cur1.TextAlign = ContentAlignment.MiddleLeft;
         // 
         // LStreuung
         // 
         this.LStreuung.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left;
         this.LStreuung.AutoSize = true;
         this.LStreuung.Location = new Point(3, 22);
         this.LStreuung.Name = "LStreuung";
         this.LStreuung.Size = new Size(108, 22);
         this.LStreuung.TabIndex = 42;
         this.LStreuung.Text = "Standardabweichung";
         this.LStreuung.TextAlign = ContentAlignment.MiddleLeft;
         // 
         // hoehe
         // 
         this.hoehe.Location = new Point(117, 1);
         this.hoehe.Margin = new Padding(3, 1, 3, 1);
         this.hoehe.Name = "hoehe";
         this.hoehe.Size = new Size(100, 20);
         this.hoehe.TabIndex = 38;
         // 
         // EditorMetaLogNormal
         // 
         this.AutoScaleDimensions = new SizeF(6F, 13F);
         this.AutoScaleMode = AutoScaleMode.Font;
         this.AutoSize = true;
         this.AutoSizeMode = AutoSizeMode.GrowAndShrink;
         this.Controls.Add(this.tableLayoutPanel1);
         this.Name = "EditorMetaLogNormal";
         this.Size = new Size(242, 47);
         this.tableLayoutPanel1.ResumeLayout(false);
         this.tableLayoutPanel1.PerformLayout();
         this.ResumeLayout(false);
         this.PerformLayout();
      }

      #endregion
   }
}
