/*
 * Draws the profit distribution of a simulation result as one scatter-area series in the
 * designer-built chart. The constructor builds the two linear axes once, and every SetResults call
 * rebuilds the series from the clusters, reusing those same axes.
 */
using System.Windows.Forms;
using Telerik.Charting;
using Telerik.WinControls.UI;
using Risikoaggregation.Data;
using Telerik.WinControls.Data;
using Risikoaggregation.UI;
using Risikoaggregation.Properties;

namespace Risikoaggregation
{
    public partial class ChartControl : UserControl
    {
        private LinearAxis vertical;
        private LinearAxis horizontal;
        public ChartControl()
        {
            this.InitializeComponent();
            vertical = new LinearAxis
            {
                AxisType = AxisType.Second
            };
            horizontal = new LinearAxis
            {
                AxisType = AxisType.First
            };
            // Only the horizontal axis shows labels, so frequencies are drawn without a scale.
            vertical.ShowLabels = false;
            horizontal.ShowLabels = true;

        }
        public void SetResults(simulergebnisse sim)
        {
            this.CreateChart(sim);

        }
        private void CreateChart(simulergebnisse sim)
        {
            ScatterAreaSeries scatterArea = new ScatterAreaSeries
            {
                Name = "Q1",
                HorizontalAxis = horizontal,
                VerticalAxis = vertical
            };

            foreach (verteilungscluster cluster in sim.VGewinn.cluster)
            {
                // One point per cluster: its lower limit on x and its frequency on y.
                scatterArea.DataPoints.Add(new ScatterDataPoint(cluster.lowerlimit, cluster.frequence));
            }

            
            this.radChartView1.Title = Resources.Profit;
            this.radChartView1.ShowTitle = true;
            // Clearing first means repeated calls show only the latest result.
            this.radChartView1.Series.Clear();
            this.radChartView1.Series.Add(scatterArea);
        }
    }
}
