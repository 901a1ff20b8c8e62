/*
 * Draws a frequency distribution as a column histogram with percentile bands, plan and mean
 * markers, and a cumulative line. AddSeries is the entry point: it places one column per cluster,
 * shades the quantile ranges taken from the result and draws the plan and mean lines. It then adds
 * the cumulative series and rescales the axes. Axis hides the labels of the primary Y axis, which
 * holds column heights, while the secondary Y axis spans 0 to 1 as percentages and carries the
 * cumulative line and the anchors for every annotation, kept in one transparent series named
 * Hidden.
 */
using System;
using System.Linq;
using System.Windows.Forms.DataVisualization.Charting;
using Risikoaggregation.Data;
using Evdavik.Aggr.Charts;

namespace Evdavik.Aggr.Charts
{
	public class DistributionChartFormatter : ChartFormatter
	{
		public DistributionChartFormatter()
		{
			Chart.Size = new System.Drawing.Size(800, 300);
		}

		public DistributionChartFormatter(global::System.Windows.Forms.DataVisualization.Charting.Chart c) : base(c) {}

		public override void Axis(ChartArea area)
		{
			global::System.Windows.Forms.DataVisualization.Charting.Axis a = area.AxisX;
			a.MajorGrid.LineColor = global::System.Drawing.Color.LightGray;
			a.IsMarginVisible = false;
			a.LabelStyle.IsEndLabelVisible = true;
			global::System.Windows.Forms.DataVisualization.Charting.Axis axisY = area.AxisY;
			axisY.MajorGrid.LineColor = global::System.Drawing.Color.LightGray;
			axisY.MajorGrid.Enabled = false;
			axisY.LabelStyle.Enabled = false;
			// Column heights stay on this axis without labels or gridlines, and scale breaks are
			// enabled so one very tall column can be cut short.
			axisY.ScaleBreakStyle.Enabled = true;

			global::System.Windows.Forms.DataVisualization.Charting.Axis axisY2 = area.AxisY2;

			axisY2.MajorGrid.LineColor = global::System.Drawing.Color.LightGray;
			axisY2.MajorGrid.Enabled = true;
			axisY2.MajorGrid.Interval = 0.25;

			axisY2.LabelStyle.Format = "0%";

			axisY2.MajorTickMark.Interval = 0.25;
			axisY2.LabelStyle.Interval = 0.25;
			axisY2.MajorTickMark.LineColor = global::System.Drawing.Color.LightGray;
			// Fixed from 0 to 1 with gridlines and percent labels every 0.25, matching the
			// cumulative shares and the annotation heights used below.
			axisY2.Maximum = 1;
			axisY2.Minimum = 0;

		}

		public Series AddKumulative(string seriesname, verteilung verteilung)
		{
			// More than one cluster is required; otherwise no line is added, the secondary axis is
			// switched off and null is returned.
			if (verteilung.cluster.Length > 1)
			{
				Series s = new Series(seriesname);
				s.XValueType = ChartValueType.Double;
				s.ChartType = SeriesChartType.Line;
				Chart.Series.Add(s);
				double kumsum = 0;
				foreach (verteilungscluster c in verteilung.cluster)
				{
					if (c.frequence.IsNumber() && c.lowerlimit.IsNumber() && c.upperlimit.IsNumber())
					{
						// Running total of the cluster shares, plotted at each cluster's midpoint;
						// shares of 0.2, 0.5 and 0.3 give points at 0.2, 0.7 and 1.0, and clusters
						// with a non-finite share or limit are skipped without adding to the sum.
						kumsum += c.frequence;
						int i = s.Points.AddXY((c.lowerlimit + c.upperlimit) / 2, double.IsInfinity(kumsum) ? double.NaN : kumsum);
						s.Points[i].ToolTip = $"Verteilung: {kumsum:0.0%}<{c.upperlimit:#,##0.##}";
					}
				}
				s.Color = System.Drawing.Color.Goldenrod;
				s.BorderWidth = 2;
				s.YAxisType = AxisType.Secondary;
				s.ToolTip = "Verteilung";

				Chart.ChartAreas[0].AxisY2.Enabled = AxisEnabled.True;
				return s;
			}
			Chart.ChartAreas[0].AxisY2.Enabled = AxisEnabled.False;
			return null;
		}

		public void QuantilRange(ChartArea area, int level, double lower, double upper, string lowertext, string uppertext)
		{
			// Nothing is drawn unless both bounds are finite and lower is strictly below upper.
			if (lower.IsNumber() && upper.IsNumber() && lower < upper)
			{
				StripLine sl = new StripLine();
				sl.BackColor = System.Drawing.Color.FromArgb(60, System.Drawing.Color.Green);
				// The strip starts at lower and spans upper minus lower on the X axis, so bounds
				// of 10 and 30 shade the range from 10 to 30.
				sl.IntervalOffset = lower;
				sl.StripWidth = upper - lower;
				sl.ForeColor = System.Drawing.Color.Green;
				area.AxisX.StripLines.Add(sl);
				Series s = Hidden;
				// The labels hang on hidden points at height 1, the top of the secondary axis, so
				// they sit above the band's edges.
				int i = s.Points.AddXY(lower, 1);

				TextAnnotation txt = new TextAnnotation();
				txt.Font = new System.Drawing.Font("Microsoft Sans Serif", 7F);
				txt.SetAnchor(s.Points[i]);
				txt.ForeColor = System.Drawing.Color.Green;
				txt.AllowMoving = false;
				txt.AllowAnchorMoving = false;
				txt.AllowSelecting = false;
				txt.AxisX = area.AxisX;
				txt.AxisY = area.AxisY2;
				txt.Text = lowertext;
				Chart.Annotations.Add(txt);
				txt = new TextAnnotation();
				txt.Font = new System.Drawing.Font("Microsoft Sans Serif", 7F);
				i = s.Points.AddXY(upper, 1);
				txt.SetAnchor(s.Points[i]);
				txt.ForeColor = System.Drawing.Color.Green;
				txt.Text = uppertext;
				txt.AllowMoving = false;
				txt.AllowAnchorMoving = false;
				txt.AllowSelecting = false;
				txt.AxisX = area.AxisX;
				txt.AxisY = area.AxisY2;
				Chart.Annotations.Add(txt);
			}
		}

		public void PlanUndMittelwert(ChartArea a, double planwert, double mittelwert)
		{
			if (planwert.IsNumber())
			{
				// Plan and mean callouts are anchored at different heights, 0.6 and 0.8 on the
				// secondary axis, so their labels stay apart when the values are close.
				AddLine(a, planwert, 0.6, Risikoaggregation.Properties.Resources.chartPlanwert);
			}

			if (mittelwert.IsNumber())
			{
				AddLine(a, mittelwert, 0.8, Risikoaggregation.Properties.Resources.chartMittelwert);
			}
		}

		private Series Hidden
		{
			get
			{
				// The lookup by name lets every caller reuse the same anchor series on this chart.
				Series s = Chart.Series.FindByName("Hidden");
				if (s == null)
				{
					s = new Series("Hidden");
					s.ChartType = SeriesChartType.Point;
					s.IsVisibleInLegend = false;
					s.YAxisType = AxisType.Secondary;
					s.Color = System.Drawing.Color.Transparent;
					Chart.Series.Add(s);
				}
				return s;
			}
		}

		public void AddLine(ChartArea area, double value, double yvalue, string text)
		{
			Series s = Hidden;

			int i = s.Points.AddXY(value, yvalue);

			VerticalLineAnnotation ca = new VerticalLineAnnotation();
			ca.SetAnchor(s.Points[i]);
			ca.LineColor = System.Drawing.Color.Yellow;
			ca.LineWidth = 2;
			ca.AllowMoving = false;
			ca.AllowAnchorMoving = false;
			ca.AllowSelecting = false;
			ca.AxisX = area.AxisX;
			ca.AxisY = area.AxisY2;
			// An infinitive line spans the full plot height, and clipping keeps it inside the
			// chart area.
			ca.IsInfinitive = true;
			ca.ClipToChartArea = area.Name;
			ca.ToolTip = $"{text} = {value:#,##0.##}";
			Chart.Annotations.Add(ca);

			CalloutAnnotation ca2 = new CalloutAnnotation();
			ca2.SetAnchor(s.Points[i]);
			ca2.CalloutStyle = CalloutStyle.SimpleLine;
			ca2.Text = text;
			ca2.ForeColor = System.Drawing.Color.FromArgb(255, System.Drawing.Color.Black);
			ca2.LineColor = System.Drawing.Color.FromArgb(255, System.Drawing.Color.Black);
			ca2.BackColor = System.Drawing.Color.Transparent;
			ca2.AxisX = area.AxisX;
			ca2.Font = new System.Drawing.Font("Trebuchet MS", 7F);
			ca2.ToolTip = $"{text} = {value:#,##0.##}";
			Chart.Annotations.Add(ca2);
		}

		public void AddSeries(string seriesname, ergebnis e, bool bReverseNiveau, verteilung v, string format, double planwert, float n95, float n99)
		{
			Series s = new Series(seriesname);
			s.ChartType = SeriesChartType.Column;
			s["MinPixelPointWidth"] = "2";
			s.SetCustomProperty("PointWidth", "1");
			s.XValueType = ChartValueType.Double;
			s.BorderColor = System.Drawing.Color.FromArgb(180, 26, 59, 105);
			double hidden_dist = 0;
			ChartArea a = Chart.ChartAreas[0];
			// NaN limits restore automatic X scaling after earlier calls; the single-cluster case
			// below replaces them.
			a.AxisX.Maximum = double.NaN;
			a.AxisX.Minimum = double.NaN;
			if (v.cluster.Count() == 1)
			{
				var c = v.cluster[0];

				double mw = (c.lowerlimit + c.upperlimit) / 2;
				if (mw.IsNumber())
				{
					// When the only cluster spans exactly 0 to 0, the column moves to 0.00001 and
					// the plan and mean lines shift by 0.000001.
					if (c.lowerlimit == 0 && c.upperlimit == 0)
					{
						hidden_dist = 0.000001;
						mw = 0.00001;
					}
					s.Points.AddXY(mw, 1);
					// Padding the range by 1 on each side keeps the lone column visible; limits of
					// 5 and 15 give an axis from 4 to 16.
					a.AxisX.Minimum = v.cluster[0].lowerlimit - 1;
					a.AxisX.Maximum = v.cluster[0].upperlimit + 1;
					s.Points[0].ToolTip = string.Format("[{0:" + format + "}-{1:" + format + "}]={2:0.0%}", c.lowerlimit, c.upperlimit, c.frequence);
					s["MinPixelPointWidth"] = "5";
				}
			}
			else
			if (v.IsEquidistant)
			{
				for (int i = 0; i < v.cluster.Length; i++)
				{
					var c = v.cluster[i];
					if (c.center.IsNumber() && c.frequence.IsNumber())
					{
						int j = s.Points.AddXY(c.center, c.frequence);
						s.Points[j].ToolTip = string.Format("[{0:" + format + "}-{1:" + format + "}]={2:0.0%}", c.lowerlimit, c.upperlimit, c.frequence);
					}
				}
			}
			else
			{ // Nicht äquidistant -> mit 1px Lücke punkte hinzufügen

				for (int i = 0; i < v.cluster.Length; i++)
				{
					var c = v.cluster[i];
					// A gap exists when this cluster starts more than 1.5 default widths after the
					// previous start; with width 10 and clusters at 0–10 and 40–50, 40 exceeds 15,
					// so a zero-height point at max(10, 10.000001) = 10.000001 separates them.
					if (v.DefaultClusterWidth > 0 && i > 0 && c.lowerlimit > v.cluster[i - 1].lowerlimit + v.DefaultClusterWidth * 1.5)
					{
						s.Points.AddXY(Math.Max(v.cluster[i - 1].lowerlimit + v.DefaultClusterWidth, v.cluster[i - 1].upperlimit + 0.000001), 0);
					}

					if (c.lowerlimit.IsNumber() && c.upperlimit.IsNumber() && c.frequence.IsNumber())
					{
						int j = s.Points.AddXY((c.upperlimit + c.lowerlimit) / 2 + 0.000001, c.frequence);
						s.Points[j].ToolTip = string.Format("[{0:" + format + "}-{1:" + format + "}]={2:0.0%}", c.lowerlimit, c.upperlimit, c.frequence);
					}
				}
			}

			EmptyPointStyle(s);

			if (bReverseNiveau)
			{
				// The outer band is drawn only when the two levels differ; with equal levels just
				// one band appears.
				if (n99 != n95)
				{
					QuantilRange(a, 0, e[1F - n99].quantil, e[n99].quantil, (1F - n99).ToString("0.#%"), n99.ToString("0.#%"));
				}
				QuantilRange(a, 1, e[1F - n95].quantil, e[n95].quantil, (1F - n95).ToString("0.#%"), n95.ToString("0.#%"));
			}
			else
			{
				if (n99 != n95)
				{
					QuantilRange(a, 0, e[n99].quantil, e[1F - n99].quantil, n99.ToString("0.#%"), (1F - n99).ToString("0.#%"));
				}
				// With n95 = 0.05 the band runs from e[0.05].quantil to e[0.95].quantil, labelled
				// 5% and 95%; the reversed branch reads the same quantiles for a level given as
				// 0.95.
				QuantilRange(a, 1, e[n95].quantil, e[1F - n95].quantil, n95.ToString("0.#%"), (1F - n95).ToString("0.#%"));
			}

			PlanUndMittelwert(a, planwert + hidden_dist, e.mw + hidden_dist);
			s.ChartArea = "Default";
			Chart.Series.Add(s);

			// The cumulative series takes the histogram's name with the prefix #K#.
			AddKumulative("#K#" + s.Name, v);

			Chart.DataBind();

			// Recalculating after data binding makes the axis ranges take in every series and
			// point added above.
			Chart.ChartAreas[0].RecalculateAxesScale();
		}
	}
}
