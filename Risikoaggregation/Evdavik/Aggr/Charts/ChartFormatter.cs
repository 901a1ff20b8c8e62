/*
 * Applies a fixed visual style to a Windows Forms chart and adds date-based line series to it. A
 * formatter either creates its own 300 by 200 chart or wraps a given one. Subclasses can override
 * the virtual styling methods for the border, the X axis, empty points and the title. CreateSeries
 * pairs dates with values, and it marks infinite values as empty points that are drawn with the
 * EmptyPointStyle settings.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms.DataVisualization.Charting;
using Evdavik.GlobalRes;

namespace Evdavik.Aggr.Charts
{
	public class ChartFormatter
	{
		private readonly global::System.Windows.Forms.DataVisualization.Charting.Chart m_chart;

		[ExternalSwitch("Chart Image Path")]
		public static string ChartImage;

		public ChartFormatter()
		{
			m_chart = new global::System.Windows.Forms.DataVisualization.Charting.Chart();
			m_chart.Size = new global::System.Drawing.Size(300, 200);
		}

		public ChartFormatter(global::System.Windows.Forms.DataVisualization.Charting.Chart chart)
		{
			m_chart = chart;
		}

		public global::System.Windows.Forms.DataVisualization.Charting.Chart Chart => m_chart;

		protected double InfToNan(double value)
		{
			// Both positive and negative infinity become NaN; NaN and finite values pass through
			// unchanged.
			if (double.IsInfinity(value))
			{
				return double.NaN;
			}
			return value;
		}

		public virtual void BorderAndFrame()
		{
			m_chart.BorderSkin.BorderDashStyle = global::System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.Solid;
			m_chart.BorderSkin.BorderColor = global::System.Drawing.Color.Green;
			m_chart.BorderSkin.BorderWidth = 1;
			m_chart.BorderSkin.PageColor = global::System.Drawing.Color.Transparent;
			m_chart.BorderSkin.SkinStyle = global::System.Windows.Forms.DataVisualization.Charting.BorderSkinStyle.Emboss;
			m_chart.BorderlineDashStyle = global::System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.Solid;
			m_chart.BorderlineColor = global::System.Drawing.Color.DarkBlue;
			m_chart.BorderlineWidth = 1;
		}

		public virtual void Axis(ChartArea area)
		{
			global::System.Windows.Forms.DataVisualization.Charting.Axis a = area.AxisX;
			a.MajorGrid.LineColor = global::System.Drawing.Color.LightGray;
			a.IsMarginVisible = false;
			a.LabelStyle.Interval = 1;
			// Labels and grid step one year at a time and show just the four-digit year.
			a.LabelStyle.IntervalType = global::System.Windows.Forms.DataVisualization.Charting.DateTimeIntervalType.Years;
			a.LabelStyle.IsEndLabelVisible = true;
			a.LabelStyle.IntervalOffset = 0;
			a.LabelStyle.IntervalOffsetType = global::System.Windows.Forms.DataVisualization.Charting.DateTimeIntervalType.Years;
			a.LabelStyle.Format = "yyyy";
			// A NaN minimum and maximum leave the axis range to the chart's automatic scaling.
			a.Minimum = double.NaN;
			a.Maximum = double.NaN;
			a.Interval = 1;
			a.IntervalType = global::System.Windows.Forms.DataVisualization.Charting.DateTimeIntervalType.Years;
			a.IntervalAutoMode = global::System.Windows.Forms.DataVisualization.Charting.IntervalAutoMode.FixedCount;
			a.IsLabelAutoFit = true;
			a.IntervalOffset = 0;
			a.IntervalOffsetType = global::System.Windows.Forms.DataVisualization.Charting.DateTimeIntervalType.Years;

			a.MajorGrid.LineColor = global::System.Drawing.Color.LightGray;
		}

		public virtual void EmptyPointStyle(global::System.Windows.Forms.DataVisualization.Charting.Series s)
		{
			s.EmptyPointStyle.Color = global::System.Drawing.Color.LightGreen;
			s.EmptyPointStyle.BorderWidth = 2;
			s.EmptyPointStyle.BorderDashStyle = ChartDashStyle.Dash;
			s.EmptyPointStyle.MarkerSize = 7;
			s.EmptyPointStyle.MarkerStyle = MarkerStyle.Cross;
			s.EmptyPointStyle.MarkerBorderColor = Color.Black;
			s.EmptyPointStyle.MarkerColor = Color.LightGray;
		}

		public virtual void MainTitle(string title)
		{
			Chart.Titles.Add(title);
			Chart.Titles[0].Font = new Font("Trebuchet MS", 12F);
		}

		/// <summary>
		/// Method to create and add a new Series to the chart
		/// </summary>
		public void CreateSeries(string seriesname, string serieslabel, string format, IEnumerable<DateTime> xvalues, IEnumerable<double> yvalues, Color color, bool smooth)
		{
			Series s = new Series(seriesname);
			s.ChartType = smooth ? global::System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Spline : global::System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Line;
			s.XValueType = global::System.Windows.Forms.DataVisualization.Charting.ChartValueType.DateTime;
			s.LegendText = serieslabel ?? string.Empty;
			s.Color = color;

			// Dates are read in step with the values, so the n-th value is paired with the n-th
			// date; xvalues needs at least as many items as yvalues.
			global::System.Collections.Generic.IEnumerator<global::System.DateTime> xenum = xvalues.GetEnumerator();
			foreach (double d in yvalues)
			{
				xenum.MoveNext();

				// X is stored as an OLE Automation date number, which the DateTime value type
				// turns back into dates for the labels.
				int i = s.Points.AddXY(xenum.Current.ToOADate(), d);
				if (double.IsInfinity(d))
				{
					// The point keeps its infinite Y but is flagged empty, so it is drawn with the
					// style set by EmptyPointStyle instead of as a regular point.
					s.Points[i].IsEmpty = true;
				}
			}

			// The #VAL keyword shows each point's Y value in the tooltip, formatted with the given
			// format string.
			s.ToolTip = "#VAL{" + format + "}";
			Chart.Series.Add(s);
			// Styling is applied after the series joins the chart and changes only the series'
			// empty point style.
			EmptyPointStyle(s);
		}
	}
}
