// Stand-in for MS Chart (System.Windows.Forms.DataVisualization), written for this project because
// Mono's assembly is a shell: the enumerations the project's chart code names.
namespace System.Windows.Forms.DataVisualization.Charting
{
	public enum SeriesChartType { Point, Line, Spline, Column, Area, SplineArea }

	public enum ChartValueType { Auto, Double, DateTime }

	public enum ChartDashStyle { NotSet, Dash, Solid }

	public enum BorderSkinStyle { None, Emboss }

	public enum DateTimeIntervalType { Auto, Number, Years, Months, Days }

	public enum IntervalAutoMode { FixedCount }

	public enum MarkerStyle { None, Circle, Cross }

	public enum AxisType { Primary, Secondary }

	public enum AxisEnabled { Auto, True, False }

	public enum CalloutStyle { SimpleLine, Rectangle }
}
