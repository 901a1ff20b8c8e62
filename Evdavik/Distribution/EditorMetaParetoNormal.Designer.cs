using System.Drawing;
using System.Windows.Forms;

namespace Evdavik.Distribution
{
   partial class EditorMetaParetoNormal
   {
      private TableLayoutPanel tableLayoutPanel1;
      internal Label LHoehe;
      internal CabinetTextControl hoehe;
      internal Label cur1;
      internal Label LStreuung;
      internal CabinetTextControl StdAbwAbsolute;
      internal Label cur2;
      internal Label LParetoFrom;
      internal CabinetTextControl QuantilBox;
      internal Label LParetoApply;
      internal Label LExponent;
      internal CabinetTextControl PotenzBox;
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
         this.LHoehe = new Label();
         this.hoehe = new CabinetTextControl();
         this.cur1 = new Label();
         this.LStreuung = new Label();
         this.StdAbwAbsolute = new CabinetTextControl();
         this.cur2 = new Label();
         this.LParetoFrom = new Label();
         this.QuantilBox = new CabinetTextControl();
         this.LParetoApply = new Label();
         this.LExponent = new Label();
         this.PotenzBox = new CabinetTextControl();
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
         this.tableLayoutPanel1.Controls.Add(this.LHoehe, 0, 0);
         this.tableLayoutPanel1.Controls.Add(this.hoehe, 1, 0);
         this.tableLayoutPanel1.Controls.Add(this.cur1, 2, 0);
         this.tableLayoutPanel1.Controls.Add(this.LStreuung, 0, 1);
         this.tableLayoutPanel1.Controls.Add(this.StdAbwAbsolute, 1, 1);
         this.tableLayoutPanel1.Controls.Add(this.cur2, 2, 1);
         this.tableLayoutPanel1.Controls.Add(this.LParetoFrom, 0, 2);
         this.tableLayoutPanel1.Controls.Add(this.QuantilBox, 1, 2);
         this.tableLayoutPanel1.Controls.Add(this.LParetoApply, 2, 2);
         this.tableLayoutPanel1.Controls.Add(this.LExponent, 0, 3);
         this.tableLayoutPanel1.Controls.Add(this.PotenzBox, 1, 3);
         this.tableLayoutPanel1.Location = new Point(0, 0);
         this.tableLayoutPanel1.Name = "tableLayoutPanel1";
         this.tableLayoutPanel1.RowCount = 4;
         this.tableLayoutPanel1.RowStyles.Add(new RowStyle());
         this.tableLayoutPanel1.RowStyles.Add(new RowStyle());
         this.tableLayoutPanel1.RowStyles.Add(new RowStyle());
         this.tableLayoutPanel1.RowStyles.Add(new RowStyle());
         this.tableLayoutPanel1.Size = new Size(300, 88);
         this.tableLayoutPanel1.TabIndex = 0;
         // 
         // LHoehe
         // 
         this.LHoehe.AutoSize = true;
         this.LHoehe.Margin = new Padding(3, 4, 3, 0);
         this.LHoehe.Name = "LHoehe";
         this.LHoehe.TabIndex = 37;
         this.LHoehe.Text = "Erwartungswert";
         // 
         // hoehe
         // 
         this.hoehe.Margin = new Padding(3, 1, 3, 1);
         this.hoehe.Name = "hoehe";
         this.hoehe.Size = new Size(100, 20);
         this.hoehe.TabIndex = 38;
         // 
         // cur1
         // 
         this.cur1.AutoSize = true;
         this.cur1.Margin = new Padding(3, 4, 3, 0);
         this.cur1.Name = "cur1";
         this.cur1.TabIndex = 39;
         this.cur1.Text = "€";
         // 
         // LStreuung
         // 
         this.LStreuung.AutoSize = true;
         this.LStreuung.Margin = new Padding(3, 4, 3, 0);
         this.LStreuung.Name = "LStreuung";
         this.LStreuung.TabIndex = 42;
         this.LStreuung.Text = "Standardabweichung";
         // 
         // StdAbwAbsolute
         // 
         this.StdAbwAbsolute.Margin = new Padding(3, 1, 3, 1);
         this.StdAbwAbsolute.Name = "StdAbwAbsolute";
         this.StdAbwAbsolute.Size = new Size(100, 20);
         this.StdAbwAbsolute.TabIndex = 43;
         // 
         // cur2
         // 
         this.cur2.AutoSize = true;
         this.cur2.Margin = new Padding(3, 4, 3, 0);
         this.cur2.Name = "cur2";
         this.cur2.TabIndex = 44;
         this.cur2.Text = "€";
         // 
         // LParetoFrom
         // 
         this.LParetoFrom.AutoSize = true;
         this.LParetoFrom.Margin = new Padding(3, 4, 3, 0);
         this.LParetoFrom.Name = "LParetoFrom";
         this.LParetoFrom.TabIndex = 45;
         this.LParetoFrom.Text = "ab dem";
         // 
         // QuantilBox
         // 
         this.QuantilBox.Margin = new Padding(3, 1, 3, 1);
         this.QuantilBox.Name = "QuantilBox";
         this.QuantilBox.Size = new Size(100, 20);
         this.QuantilBox.TabIndex = 46;
         // 
         // LParetoApply
         // 
         this.LParetoApply.AutoSize = true;
         this.LParetoApply.Margin = new Padding(3, 4, 3, 0);
         this.LParetoApply.Name = "LParetoApply";
         this.LParetoApply.TabIndex = 48;
         this.LParetoApply.Text = "Quantil Pareto verteilen";
         // 
         // LExponent
         // 
         this.LExponent.AutoSize = true;
         this.LExponent.Margin = new Padding(3, 4, 3, 0);
         this.LExponent.Name = "LExponent";
         this.LExponent.TabIndex = 50;
         this.LExponent.Text = "Exponent";
         // 
         // PotenzBox
         // 
         this.PotenzBox.Margin = new Padding(3, 1, 3, 1);
         this.PotenzBox.Name = "PotenzBox";
         this.PotenzBox.Size = new Size(100, 20);
         this.PotenzBox.TabIndex = 49;
         // 
         // EditorMetaParetoNormal
         // 
         this.AutoScaleDimensions = new SizeF(6F, 13F);
         this.AutoScaleMode = AutoScaleMode.Font;
         this.AutoSize = true;
         this.AutoSizeMode = AutoSizeMode.GrowAndShrink;
         this.Controls.Add(this.tableLayoutPanel1);
         this.Name = "EditorMetaParetoNormal";
         this.Size = new Size(303, 91);
         this.tableLayoutPanel1.ResumeLayout(false);
         this.tableLayoutPanel1.PerformLayout();
         this.ResumeLayout(false);
         this.PerformLayout();
      }

      #endregion
   }
}
