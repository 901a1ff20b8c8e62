// Stand-in for MS Chart (System.Windows.Forms.DataVisualization), written for this project because
// Mono's assembly is a shell: chart areas, axes, grids, labels and strip lines.
using System.Collections.ObjectModel;
using System.Drawing;

namespace System.Windows.Forms.DataVisualization.Charting
{
	public class Grid
	{
		public bool Enabled { get; set; } = true;
		public Color LineColor { get; set; } = Color.Black;
		/// <summary>NaN or 0: the axis interval.</summary>
		public double Interval { get; set; } = double.NaN;
	}

	public class TickMark : Grid
	{
	}

	public class LabelStyle
	{
		public bool Enabled { get; set; } = true;
		public string Format { get; set; } = string.Empty;
		public double Interval { get; set; } = double.NaN;
		public DateTimeIntervalType IntervalType { get; set; } = DateTimeIntervalType.Auto;
		public double IntervalOffset { get; set; } = double.NaN;
		public DateTimeIntervalType IntervalOffsetType { get; set; } = DateTimeIntervalType.Auto;
		public bool IsEndLabelVisible { get; set; } = true;
	}

	public class AxisScaleBreakStyle
	{
		public bool Enabled { get; set; }
	}

	public class StripLine
	{
		public double IntervalOffset { get; set; }
		public double StripWidth { get; set; }
		public Color BackColor { get; set; } = Color.Empty;
		public Color ForeColor { get; set; } = Color.Black;
	}

	public class StripLinesCollection : Collection<StripLine>
	{
	}

	public class Axis
	{
		internal Axis() { }

		public AxisEnabled Enabled { get; set; } = AxisEnabled.Auto;
		/// <summary>NaN: computed from the data.</summary>
		public double Minimum { get; set; } = double.NaN;
		public double Maximum { get; set; } = double.NaN;
		/// <summary>NaN or 0: computed.</summary>
		public double Interval { get; set; } = double.NaN;
		public DateTimeIntervalType IntervalType { get; set; } = DateTimeIntervalType.Auto;
		public double IntervalOffset { get; set; }
		public DateTimeIntervalType IntervalOffsetType { get; set; } = DateTimeIntervalType.Auto;
		public IntervalAutoMode IntervalAutoMode { get; set; } = IntervalAutoMode.FixedCount;
		public bool IsMarginVisible { get; set; } = true;
		public bool IsLabelAutoFit { get; set; } = true;
		public Grid MajorGrid { get; } = new Grid();
		public TickMark MajorTickMark { get; } = new TickMark();
		public LabelStyle LabelStyle { get; } = new LabelStyle();
		public AxisScaleBreakStyle ScaleBreakStyle { get; } = new AxisScaleBreakStyle();
		public StripLinesCollection StripLines { get; } = new StripLinesCollection();
	}

	public class ChartArea
	{
		public ChartArea() : this(string.Empty) { }

		public ChartArea(string name)
		{
			Name = name;
			AxisX = new Axis();
			AxisY = new Axis();
			AxisY2 = new Axis();
		}

		public string Name { get; set; }
		/// <summary>
		/// Only the primary X axis and the two Y axes exist here; MS Chart's ChartArea also has
		/// AxisX2.
		/// </summary>
		public Axis AxisX { get; }
		public Axis AxisY { get; }
		public Axis AxisY2 { get; }

		internal Chart Chart { get; set; }

		/// <summary>Scales are computed from the data at each paint; this repaints.</summary>
		public void RecalculateAxesScale()
		{
			// This only repaints, so the axes' Minimum, Maximum and Interval keep what was set
			// (NaN when automatic), unlike MS Chart, where this call computes the scale at once
			// and those properties then give the computed values.
			Chart?.Invalidate();
		}
	}

	public class ChartAreaCollection : Collection<ChartArea>
	{
		private readonly Chart m_chart;

		internal ChartAreaCollection(Chart chart)
		{
			m_chart = chart;
		}

		public ChartArea FindByName(string name)
		{
			foreach (ChartArea a in this)
				if (a.Name == name) return a;
			return null;
		}

		protected override void InsertItem(int index, ChartArea item)
		{
			item.Chart = m_chart;
			base.InsertItem(index, item);
		}
	}
}
