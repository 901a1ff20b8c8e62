/*
 * Shows simulation results in a grid whose row 0 and column 0 hold the designer's header labels
 * and copy button, while the constructor fills every other cell with a label. SetResults reads
 * plan values from the project and package and writes rows 1 to 8 through SetLine, ClearResults
 * blanks those cells, and the copy button puts the whole grid on the clipboard as tab-separated
 * text. SetLine and ClearResults depend on the constructor having filled every cell in rows 1–8
 * and columns 1–5.
 */
using Risikoaggregation.Data;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using Risikoaggregation.Properties;
using static Risikoaggregation.Data.Project;

namespace Risikoaggregation
{
    public partial class ResultControl : UserControl
    {
        /// <summary>
        /// Counts include the header row and column, so the loops start at 1 to skip them.
        /// </summary>
        public const int _rows = 9;
        public const int _cols = 6;
        /// <summary>
        /// Indexed by grid column; entry 0 stays empty because column 0 holds the row labels.
        /// </summary>
        string[] columntooltip = new string[] { string.Empty   ,
            Risikoaggregation.Properties.Resources.TipPlanwert ,
            Risikoaggregation.Properties.Resources.TipMittelwert  ,
            Risikoaggregation.Properties.Resources.TipStdAbw ,
            Risikoaggregation.Properties.Resources.TipVarCoff ,
            Risikoaggregation.Properties.Resources.TipQuantil};
        public ResultControl()
        {
            InitializeComponent();
            for (int i = 1; i < _rows; i++)
                for (int j = 1; j < _cols; j++)
                {
                    Label la = new Label()
                    {
                        TextAlign = System.Drawing.ContentAlignment.MiddleRight,
                        Anchor = AnchorStyles.Right ,
                        AutoSize = true
                    };
                    tableLayoutPanel1.Controls.Add(la, j, i);
                    toolTip1.SetToolTip(la, columntooltip[j]);
                }
        }
        protected void SetLine(int row, ergebnis erg, string format, bool bReverse, double planwert)
        {
            if (erg is null) { throw new ArgumentNullException(); }
            // Columns 1 to 5 are plan value, mw, mwabw, their ratio and one quantile.
            tableLayoutPanel1.GetControlFromPosition(1, row).Text = planwert.ToString(format);
            tableLayoutPanel1.GetControlFromPosition(2, row).Text = erg.mw.ToString(format);
            tableLayoutPanel1.GetControlFromPosition(3, row).Text = erg.mwabw.ToString(format);
            // Ratio of mwabw to mw, e.g. 50 / 200 gives "25.0%"; an mw of zero produces a
            // non-finite value instead of an exception.
            tableLayoutPanel1.GetControlFromPosition(4, row).Text = (erg.mwabw / erg.mw).ToString("0.0%");
            // Income and profit rows pass true and read the 0.05 entry; the cost row passes false
            // and reads the 0.95 entry.
            tableLayoutPanel1.GetControlFromPosition(5, row).Text = erg[bReverse ? 0.05f : 0.95f].quantil.ToString(format);
        }
        public void SetResults(simulergebnisse sim, Project data, ProjectPackage package)
        {
            double planErlös = data.Einnahmen.Planwert;
            double planKosten = data.Ausgaben.Planwert;
            double planErlösOP = data.Einnahmen.PlanwertOperativ;
            double planKostenOP = data.Ausgaben.PlanwertOperativ;
            SetLine(1, sim.Einnahmen, "#,##0.00", true, planErlös);
            SetLine(2, sim.Ausgaben, "#,##0.00", false, planKosten);
            SetLine(3, sim.EBIT, "#,##0.00", true, planErlösOP - planKostenOP);
            SetLine(4, sim.GewinnVorSteuern, "#,##0.00", true, planErlös - planKosten);
            SetLine(5, sim.GewinnNachSteuern, "#,##0.00", true, package.GewinnNachSteuern(planErlös - planKosten));
            // Planned return is profit over revenue, e.g. (1000 - 800) / 1000 = 0.2, shown as
            // "20.00%".
            SetLine(6, sim.Rendite, "#,##0.00%", true, (planErlös - planKosten) / planErlös);
            // Plan EKQ and ROCE are derived from the planned operative and total profit plus the
            // package's balance figures, matching the simulated rows 7 and 8.
            EKQ_ROCE plan = new EKQ_ROCE(planErlösOP - planKostenOP, planErlös - planKosten, package.eigenkapital, package.bilanzsumme, package.CE);
            SetLine(7, sim.EKQ, "#,##0.00%", true, plan.EKQ);
            SetLine(8, sim.ROCE, "#,##0.00%", true, plan.ROCE);
        }
        public void ClearResults()
        {
            for (int i = 1; i < _rows; i++)
                for (int j = 1; j < _cols; j++)
                {
                    tableLayoutPanel1.GetControlFromPosition(j, i).Text = string.Empty;
                }
        }
        private void btnCopy_Click(object sender, EventArgs e)
        {
            StringBuilder clipboard = new StringBuilder();
            for (int i = 0; i < tableLayoutPanel1.RowCount; i++)
            {
                List<string> cells = new List<string>();
                for (int j = 0; j < tableLayoutPanel1.ColumnCount; j++)
                {
                    // The top-left cell is the copy button, so an empty cell is copied instead of
                    // its caption; line breaks become spaces so each grid row stays one clipboard
                    // line.
                    if (i != 0 || j != 0) { cells.Add(tableLayoutPanel1.GetControlFromPosition(j, i).Text?.Replace("\r\n", " ")); }
                    else
                    { cells.Add(string.Empty); }
                }
                clipboard.AppendLine(string.Join("\t", cells));
            }

            Clipboard.SetText(clipboard.ToString());
        }
    }
}
