// Stand-in for MS Chart (System.Windows.Forms.DataVisualization), written for this project because
// Mono's assembly is a shell: series, their data points and the point styles.
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Drawing;

namespace System.Windows.Forms.DataVisualization.Charting
{
	/// <summary>Look of a point (or of a series' empty points).</summary>
	public class DataPointCustomProperties
	{
		public Color Color { get; set; } = Color.Empty;
		public Color BorderColor { get; set; } = Color.Empty;
		public int BorderWidth { get; set; } = 1;
		public ChartDashStyle BorderDashStyle { get; set; } = ChartDashStyle.Solid;
		public int MarkerSize { get; set; } = 5;
		public MarkerStyle MarkerStyle { get; set; } = MarkerStyle.None;
		public Color MarkerColor { get; set; } = Color.Empty;
		public Color MarkerBorderColor { get; set; } = Color.Empty;
		public string ToolTip { get; set; } = string.Empty;
	}

	public class DataPoint : DataPointCustomProperties
	{
		public DataPoint(double xValue, double yValue)
		{
			XValue = xValue;
			YValues = new[] { yValue };
		}

		public double XValue { get; set; }
		public double[] YValues { get; set; } = new double[] { 0 };
		public bool IsEmpty { get; set; }

		/// <summary>The series holding the point (an anchored annotation takes its axes).</summary>
		internal Series Series { get; set; }
	}

	public class DataPointCollection : Collection<DataPoint>
	{
		private readonly Series m_series;

		internal DataPointCollection(Series series)
		{
			m_series = series;
		}

		/// <summary>Adds a point and returns its index.</summary>
		public int AddXY(double xValue, double yValue)
		{
			Add(new DataPoint(xValue, yValue));
			return Count - 1;
		}

		protected override void InsertItem(int index, DataPoint item)
		{
			item.Series = m_series;
			base.InsertItem(index, item);
		}
	}

	public class Series : DataPointCustomProperties
	{
		private readonly Dictionary<string, string> m_custom = new Dictionary<string, string>();

		public Series() : this(string.Empty) { }

		public Series(string name)
		{
			Name = name;
			Points = new DataPointCollection(this);
		}

		public string Name { get; set; }
		public SeriesChartType ChartType { get; set; } = SeriesChartType.Column;
		public DataPointCollection Points { get; }
		public ChartValueType XValueType { get; set; } = ChartValueType.Auto;
		public AxisType YAxisType { get; set; } = AxisType.Primary;
		public string LegendText { get; set; } = string.Empty;
		public bool IsVisibleInLegend { get; set; } = true;
		/// <summary>Name of the chart area the series is drawn in; empty means the first area.</summary>
		public string ChartArea { get; set; } = string.Empty;
		public DataPointCustomProperties EmptyPointStyle { get; } = new DataPointCustomProperties();

		/// <summary>Custom properties read when drawing (PointWidth, MinPixelPointWidth).</summary>
		public string this[string name]
		{
			get { string v; return m_custom.TryGetValue(name, out v) ? v : null; }
			set { m_custom[name] = value; }
		}

		public void SetCustomProperty(string name, string propertyValue)
		{
			this[name] = propertyValue;
		}
	}

	public class SeriesCollection : Collection<Series>
	{
		public Series FindByName(string name)
		{
			foreach (Series s in this)
				if (s.Name == name) return s;
			return null;
		}
	}
}
