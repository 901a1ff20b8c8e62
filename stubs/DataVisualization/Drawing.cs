// Stand-in for MS Chart (System.Windows.Forms.DataVisualization), written for this project because
// Mono's assembly is a shell: how the chart paints itself (border, titles, each area's axes, grids,
// strip lines and series to scale, then the annotations).
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Globalization;
using System.Linq;

namespace System.Windows.Forms.DataVisualization.Charting
{
	/// <summary>The scale one axis has in one painted area.</summary>
	internal class AxisScale
	{
		public Axis Axis;
		public ChartArea Area;
		public bool Horizontal;
		public bool Visible;
		public double Min, Max, Interval;
		public DateTimeIntervalType DateType = DateTimeIntervalType.Number;
		public float From, To;

		/// <summary>
		/// Only Years, Months and Days count as dates. With Weeks, Hours, Minutes or other such
		/// types the axis steps and labels as plain numbers, unlike MS Chart, which steps in those
		/// units and labels them as dates.
		/// </summary>
		public bool IsDate => DateType == DateTimeIntervalType.Years || DateType == DateTimeIntervalType.Months || DateType == DateTimeIntervalType.Days;

		public float ToPixel(double v)
		{
			double p = From + (v - Min) / (Max - Min) * (To - From);
			return (float)Math.Max(-100000, Math.Min(100000, p));
		}

		/// <summary>Pixel of 0 held inside the range: where columns and areas start.</summary>
		public float BasePixel => ToPixel(Math.Max(Min, Math.Min(Max, 0)));

		/// <summary>Values from Min to Max at the given step (in years, months or days on a date axis).</summary>
		public IEnumerable<double> Steps(double interval, double offset)
		{
			if (!(interval > 0)) interval = Interval;
			if (IsDate)
			{
				int step = Math.Max(1, (int)Math.Round(interval));
				DateTime d = DateTime.FromOADate(Min);
				d = DateType == DateTimeIntervalType.Years ? new DateTime(d.Year, 1, 1) : DateType == DateTimeIntervalType.Months ? new DateTime(d.Year, d.Month, 1) : d.Date;
				for (int n = 0; n < 1000; n++, d = DateType == DateTimeIntervalType.Years ? d.AddYears(step) : DateType == DateTimeIntervalType.Months ? d.AddMonths(step) : d.AddDays(step))
				{
					double v = d.ToOADate();
					if (v > Max + 1e-9) yield break;
					if (v >= Min - 1e-9) yield return v;
				}
				yield break;
			}
			if (double.IsNaN(offset)) offset = 0;
			double eps = interval * 1e-9;
			double first = Math.Ceiling((Min - offset) / interval - 1e-9) * interval + offset;
			for (int n = 0; n < 1000; n++)
			{
				double v = first + n * interval;
				if (v > Max + eps) yield break;
				yield return Math.Abs(v) < eps ? 0 : v;
			}
		}

		public string Label(double v)
		{
			string format = Axis.LabelStyle.Format;
			if (IsDate)
				return DateTime.FromOADate(v).ToString(string.IsNullOrEmpty(format) ? (DateType == DateTimeIntervalType.Years ? "yyyy" : "d") : format);
			if (!string.IsNullOrEmpty(format))
				return v.ToString(format);
			int digits = Interval > 0 ? Math.Max(0, Math.Min(12, (int)-Math.Floor(Math.Log10(Interval)) + 1)) : 6;
			return Math.Round(v, digits).ToString("#,##0.############", CultureInfo.CurrentCulture);
		}
	}

	public partial class Chart
	{
		/// <summary>
		/// These colours are not MS Chart's default BrightPastel palette, so series without a set
		/// colour look different from MS Chart.
		/// </summary>
		private static readonly Color[] Palette =
		{
			Color.SteelBlue, Color.DarkOrange, Color.Firebrick, Color.Teal, Color.Gray, Color.MidnightBlue,
			Color.Gold, Color.DeepSkyBlue, Color.IndianRed, Color.OliveDrab
		};

		/// <summary>Scales of the last paint, for the annotations and the tool tips.</summary>
		private readonly Dictionary<Axis, AxisScale> m_scales = new Dictionary<Axis, AxisScale>();
		private readonly Dictionary<ChartArea, RectangleF> m_plots = new Dictionary<ChartArea, RectangleF>();

		internal Color SeriesColor(Series s)
		{
			if (!s.Color.IsEmpty) return s.Color;
			return Palette[Math.Max(0, Series.IndexOf(s)) % Palette.Length];
		}

		internal ChartArea AreaOf(Series s)
		{
			if (string.IsNullOrEmpty(s.ChartArea)) return ChartAreas.Count > 0 ? ChartAreas[0] : null;
			return ChartAreas.FindByName(s.ChartArea);
		}

		internal void PaintChart(Graphics g, Rectangle bounds)
		{
			g.SmoothingMode = SmoothingMode.AntiAlias;
			using (var b = new SolidBrush(BackColor))
				g.FillRectangle(b, bounds);
			Rectangle inner = bounds;
			// Every skin style other than None gets this same flat frame with a drop shadow,
			// whereas MS Chart draws each style (Emboss, Raised, Sunken, the Frame styles)
			// differently.
			if (BorderSkin.SkinStyle != BorderSkinStyle.None)
			{
				if (BorderSkin.PageColor.A > 0)
					using (var b = new SolidBrush(BorderSkin.PageColor))
						g.FillRectangle(b, bounds);
				Rectangle frame = Rectangle.Inflate(bounds, -3, -3);
				frame.Width -= 3; frame.Height -= 3;
				using (var shadow = new SolidBrush(Color.FromArgb(60, Color.Black)))
					g.FillRectangle(shadow, frame.X + 3, frame.Y + 3, frame.Width, frame.Height);
				using (var b = new SolidBrush(BackColor))
					g.FillRectangle(b, frame);
				using (Pen p = MakePen(BorderSkin.BorderColor, BorderSkin.BorderWidth, BorderSkin.BorderDashStyle))
					if (p != null) g.DrawRectangle(p, frame);
				inner = Rectangle.Inflate(frame, -4, -4);
			}
			if (BorderlineDashStyle != ChartDashStyle.NotSet && BorderlineWidth > 0)
				using (Pen p = MakePen(BorderlineColor, BorderlineWidth, BorderlineDashStyle))
					if (p != null) g.DrawRectangle(p, bounds.X, bounds.Y, bounds.Width - 1, bounds.Height - 1);

			float top = inner.Top + 2;
			foreach (Title t in Titles)
			{
				if (string.IsNullOrEmpty(t.Text)) continue;
				Font f = t.Font ?? Font;
				SizeF sz = g.MeasureString(t.Text, f, inner.Width);
				using (var b = new SolidBrush(Color.Black))
				using (var sf = new StringFormat { Alignment = StringAlignment.Center })
					g.DrawString(t.Text, f, b, new RectangleF(inner.Left, top, inner.Width, sz.Height), sf);
				top += sz.Height + 2;
			}

			m_scales.Clear();
			m_plots.Clear();
			int n = ChartAreas.Count;
			float h = n > 0 ? (inner.Bottom - top) / n : 0;
			for (int i = 0; i < n; i++)
				PaintArea(g, ChartAreas[i], new RectangleF(inner.Left, top + i * h, inner.Width, h));
			PaintAnnotations(g, bounds);
		}

		private static Pen MakePen(Color color, float width, ChartDashStyle style)
		{
			if (color.IsEmpty || color.A == 0 || width <= 0) return null;
			var p = new Pen(color, width);
			// Only Dash is mapped: Dot, DashDot and DashDotDot draw solid lines here, unlike MS
			// Chart, which draws them dotted or dash-dotted.
			switch (style)
			{
				case ChartDashStyle.Dash: p.DashStyle = DashStyle.Dash; break;
			}
			return p;
		}

		private static bool IsEmptyPoint(DataPoint p)
		{
			return p.IsEmpty || double.IsNaN(p.YValues[0]) || double.IsInfinity(p.YValues[0]);
		}

		private static bool IsFilled(SeriesChartType t)
		{
			return t == SeriesChartType.Area || t == SeriesChartType.SplineArea || t == SeriesChartType.Column;
		}

		/// <summary>Smallest distance between two different X values of a column series (1 for one point).</summary>
		private static double ColumnSpacing(Series s)
		{
			double[] xs = s.Points.Select(p => p.XValue).Where(x => !double.IsNaN(x)).Distinct().OrderBy(x => x).ToArray();
			double d = double.MaxValue;
			for (int i = 1; i < xs.Length; i++) d = Math.Min(d, xs[i] - xs[i - 1]);
			return d == double.MaxValue ? 1 : d;
		}

		/// <summary>Width of a column series' columns in X units: the smallest spacing times PointWidth.</summary>
		private static double ColumnWidth(Series s)
		{
			return ColumnSpacing(s) * CustomDouble(s, "PointWidth", 0.8);
		}

		/// <summary>Each point's column in pixels, as drawn and as hit by the mouse (null where the point is not
		/// drawn): ColumnWidth wide but at least MinPixelPointWidth pixels, from the value to the axis base.</summary>
		private static RectangleF?[] ColumnRects(Series s, AxisScale x, AxisScale y)
		{
			double width = ColumnWidth(s);
			float minPx = (float)CustomDouble(s, "MinPixelPointWidth", 0);
			float baseY = y.BasePixel;
			var rects = new RectangleF?[s.Points.Count];
			for (int i = 0; i < rects.Length; i++)
			{
				DataPoint p = s.Points[i];
				if (IsEmptyPoint(p) || double.IsNaN(p.XValue)) continue;
				float l = x.ToPixel(p.XValue - width / 2), r = x.ToPixel(p.XValue + width / 2);
				float w = Math.Max(r - l, minPx);
				float cx = x.ToPixel(p.XValue), top = y.ToPixel(p.YValues[0]);
				rects[i] = RectangleF.FromLTRB(cx - w / 2, Math.Min(top, baseY), cx + w / 2, Math.Max(top, baseY));
			}
			return rects;
		}

		private static double CustomDouble(Series s, string name, double fallback)
		{
			double v;
			return double.TryParse(s[name], NumberStyles.Float, CultureInfo.InvariantCulture, out v) ? v : fallback;
		}

		private static double Nice(double raw)
		{
			if (!(raw > 0) || double.IsInfinity(raw)) return 1;
			double mag = Math.Pow(10, Math.Floor(Math.Log10(raw)));
			double r = raw / mag;
			return (r <= 1 ? 1 : r <= 2 ? 2 : r <= 2.5 ? 2.5 : r <= 5 ? 5 : 10) * mag;
		}

		/// <summary>Works out the range and interval of one axis from the series drawn against it.</summary>
		private AxisScale Scale(ChartArea area, Axis axis, bool horizontal, List<Series> series, float pixels)
		{
			// IsMarginVisible, IntervalAutoMode and ScaleBreakStyle are never read. Unlike MS
			// Chart, no margin is added beside the data other than half a column width, and no
			// scale break is drawn.
			var sc = new AxisScale { Axis = axis, Area = area, Horizontal = horizontal };
			double min = double.MaxValue, max = double.MinValue;
			bool date = false;
			foreach (Series s in series)
			{
				// Only DateTime makes a date axis; Date, Time and DateTimeOffset X values are
				// scaled and labelled as plain numbers, unlike MS Chart.
				if (horizontal && s.XValueType == ChartValueType.DateTime) date = true;
				double half = horizontal && s.ChartType == SeriesChartType.Column ? ColumnWidth(s) / 2 : 0;
				if (!horizontal && IsFilled(s.ChartType) && s.Points.Count > 0) { min = Math.Min(min, 0); max = Math.Max(max, 0); }
				foreach (DataPoint p in s.Points)
				{
					double v = horizontal ? p.XValue : p.YValues[0];
					if (double.IsNaN(v) || double.IsInfinity(v) || (!horizontal && IsEmptyPoint(p))) continue;
					min = Math.Min(min, v - half);
					max = Math.Max(max, v + half);
				}
			}
			if (!horizontal && min <= max) { min = Math.Min(min, 0); max = Math.Max(max, 0); }
			if (min > max) { min = 0; max = horizontal ? 10 : 100; }
			if (!double.IsNaN(axis.Minimum)) min = axis.Minimum;
			if (!double.IsNaN(axis.Maximum)) max = axis.Maximum;
			if (max <= min) { max = min + (date ? 365 : Math.Max(1, Math.Abs(min) * 0.1)); min -= date ? 0 : Math.Max(1, Math.Abs(min) * 0.1); }

			DateTimeIntervalType type = axis.IntervalType;
			if (type == DateTimeIntervalType.Auto || type == DateTimeIntervalType.Number) type = axis.LabelStyle.IntervalType;
			if (type == DateTimeIntervalType.Auto && date) type = max - min > 730 ? DateTimeIntervalType.Years : max - min > 60 ? DateTimeIntervalType.Months : DateTimeIntervalType.Days;
			sc.DateType = type == DateTimeIntervalType.Auto ? DateTimeIntervalType.Number : type;

			double count = Math.Max(2, pixels / (horizontal ? 90 : 40));
			if (sc.IsDate)
			{
				double unit = sc.DateType == DateTimeIntervalType.Years ? 365.25 : sc.DateType == DateTimeIntervalType.Months ? 30.44 : 1;
				sc.Interval = axis.Interval > 0 ? axis.Interval : Math.Max(1, Math.Ceiling((max - min) / unit / count));
			}
			else
			{
				sc.Interval = axis.Interval > 0 ? axis.Interval : Nice((max - min) / count);
				if (!horizontal)
				{
					if (double.IsNaN(axis.Minimum)) min = Math.Floor(min / sc.Interval + 1e-9) * sc.Interval;
					if (double.IsNaN(axis.Maximum)) max = Math.Ceiling(max / sc.Interval - 1e-9) * sc.Interval;
				}
			}
			sc.Min = min;
			sc.Max = max;
			return sc;
		}

		private List<KeyValuePair<double, string>> Labels(AxisScale sc)
		{
			var list = new List<KeyValuePair<double, string>>();
			if (!sc.Axis.LabelStyle.Enabled) return list;
			foreach (double v in sc.Steps(sc.Axis.LabelStyle.Interval, sc.Axis.LabelStyle.IntervalOffset))
			{
				if (!sc.Axis.LabelStyle.IsEndLabelVisible && (Math.Abs(v - sc.Min) < 1e-9 || Math.Abs(v - sc.Max) < 1e-9)) continue;
				list.Add(new KeyValuePair<double, string>(v, sc.Label(v)));
			}
			return list;
		}

		private void PaintArea(Graphics g, ChartArea area, RectangleF rect)
		{
			List<Series> series = Series.Where(s => AreaOf(s) == area).ToList();
			List<Series> primary = series.Where(s => s.YAxisType == AxisType.Primary).ToList();
			List<Series> secondary = series.Where(s => s.YAxisType == AxisType.Secondary).ToList();
			bool showY = area.AxisY.Enabled == AxisEnabled.True || (area.AxisY.Enabled == AxisEnabled.Auto && (primary.Count > 0 || secondary.Count == 0));
			bool showY2 = area.AxisY2.Enabled == AxisEnabled.True || (area.AxisY2.Enabled == AxisEnabled.Auto && secondary.Count > 0);
			bool showX = area.AxisX.Enabled != AxisEnabled.False;

			float topRoom = Annotations.Count > 0 ? Font.Height + 8 : 8;
			// First pass with a guessed plot size, to know the label widths.
			AxisScale x = Scale(area, area.AxisX, true, series, rect.Width - 80);
			AxisScale y = Scale(area, area.AxisY, false, primary, rect.Height - topRoom - 24);
			AxisScale y2 = Scale(area, area.AxisY2, false, secondary, rect.Height - topRoom - 24);
			var ylabels = showY ? Labels(y) : new List<KeyValuePair<double, string>>();
			var y2labels = showY2 ? Labels(y2) : new List<KeyValuePair<double, string>>();
			float left = 6 + (ylabels.Count > 0 ? ylabels.Max(l => g.MeasureString(l.Value, Font).Width) + 6 : 0);
			float right = 10 + (y2labels.Count > 0 ? y2labels.Max(l => g.MeasureString(l.Value, Font).Width) + 6 : 0);
			float bottom = 6 + (showX && area.AxisX.LabelStyle.Enabled ? Font.Height + 6 : 0);
			var plot = new RectangleF(rect.Left + left, rect.Top + topRoom, Math.Max(10, rect.Width - left - right), Math.Max(10, rect.Height - topRoom - bottom));
			x.From = plot.Left; x.To = plot.Right;
			y.From = y2.From = plot.Bottom; y.To = y2.To = plot.Top;
			x.Visible = showX; y.Visible = showY; y2.Visible = showY2;
			m_scales[area.AxisX] = x;
			m_scales[area.AxisY] = y;
			m_scales[area.AxisY2] = y2;
			m_plots[area] = plot;

			GraphicsState state = g.Save();
			g.SetClip(plot);
			foreach (AxisScale sc in new[] { x, y, y2 })
				PaintStripLines(g, sc, plot);
			foreach (AxisScale sc in new[] { x, y, y2 })
				if (sc.Visible && sc.Axis.MajorGrid.Enabled)
					using (Pen p = MakePen(sc.Axis.MajorGrid.LineColor, 1, ChartDashStyle.Solid))
						if (p != null)
							foreach (double v in sc.Steps(sc.Axis.MajorGrid.Interval, sc.Axis.IntervalOffset))
							{
								float px = sc.ToPixel(v);
								if (sc.Horizontal) g.DrawLine(p, px, plot.Top, px, plot.Bottom);
								else g.DrawLine(p, plot.Left, px, plot.Right, px);
							}
			foreach (Series s in series)
				PaintSeries(g, s, x, s.YAxisType == AxisType.Secondary ? y2 : y);
			g.Restore(state);

			using (var axisPen = new Pen(Color.Black))
			{
				if (showX) g.DrawLine(axisPen, plot.Left, plot.Bottom, plot.Right, plot.Bottom);
				if (showY) g.DrawLine(axisPen, plot.Left, plot.Top, plot.Left, plot.Bottom);
				if (showY2) g.DrawLine(axisPen, plot.Right, plot.Top, plot.Right, plot.Bottom);
			}
			if (showX) PaintAxisLabels(g, x, Labels(x), plot.Bottom, plot, rect);
			if (showY) PaintAxisLabels(g, y, ylabels, plot.Left, plot, rect);
			if (showY2) PaintAxisLabels(g, y2, y2labels, plot.Right, plot, rect);
		}

		private void PaintStripLines(Graphics g, AxisScale sc, RectangleF plot)
		{
			foreach (StripLine sl in sc.Axis.StripLines)
			{
				float a = sc.ToPixel(sl.IntervalOffset), b = sc.ToPixel(sl.IntervalOffset + sl.StripWidth);
				RectangleF r = sc.Horizontal ? RectangleF.FromLTRB(Math.Min(a, b), plot.Top, Math.Max(a, b), plot.Bottom) : RectangleF.FromLTRB(plot.Left, Math.Min(a, b), plot.Right, Math.Max(a, b));
				if (sl.StripWidth == 0)
					using (Pen p = MakePen(sl.BackColor.IsEmpty ? sl.ForeColor : sl.BackColor, 1, ChartDashStyle.Solid))
					{
						if (p != null) g.DrawLine(p, r.Left, r.Top, sc.Horizontal ? r.Left : r.Right, sc.Horizontal ? r.Bottom : r.Top);
					}
				else if (!sl.BackColor.IsEmpty)
					using (var br = new SolidBrush(sl.BackColor))
						g.FillRectangle(br, r);
			}
		}

		/// <summary>Tick marks and labels of one axis; labels are those Labels gave for its scale.</summary>
		private void PaintAxisLabels(Graphics g, AxisScale sc, List<KeyValuePair<double, string>> labels, float at, RectangleF plot, RectangleF area)
		{
			Axis axis = sc.Axis;
			using (Pen tick = axis.MajorTickMark.Enabled ? MakePen(axis.MajorTickMark.LineColor, 1, ChartDashStyle.Solid) : null)
				if (tick != null)
					foreach (double v in sc.Steps(axis.MajorTickMark.Interval, axis.IntervalOffset))
					{
						float px = sc.ToPixel(v);
						if (sc.Horizontal) g.DrawLine(tick, px, at, px, at + 4);
						else if (at <= plot.Left) g.DrawLine(tick, at - 4, px, at, px);
						else g.DrawLine(tick, at, px, at + 4, px);
					}
			if (labels.Count == 0) return;
			// IsLabelAutoFit is not read: crowded X labels are thinned by drawing only every n-th
			// one, whereas MS Chart with auto-fit may shrink, wrap or angle them.
			int every = 1;
			if (sc.Horizontal && labels.Count > 1)
			{
				float widest = labels.Max(l => g.MeasureString(l.Value, Font).Width) + 6;
				float spacing = Math.Abs(sc.ToPixel(labels[1].Key) - sc.ToPixel(labels[0].Key));
				if (spacing > 0 && widest > spacing) every = (int)Math.Ceiling(widest / spacing);
			}
			using (var b = new SolidBrush(Color.Black))
				for (int i = 0; i < labels.Count; i += every)
				{
					float px = sc.ToPixel(labels[i].Key);
					SizeF sz = g.MeasureString(labels[i].Value, Font);
					if (sc.Horizontal) g.DrawString(labels[i].Value, Font, b, Math.Max(area.Left, Math.Min(area.Right - sz.Width, px - sz.Width / 2)), at + 5);
					else if (at <= plot.Left) g.DrawString(labels[i].Value, Font, b, at - 5 - sz.Width, px - sz.Height / 2);
					else g.DrawString(labels[i].Value, Font, b, at + 5, px - sz.Height / 2);
				}
		}

		/// <summary>Y of an empty point: the mean of its nearest non-empty neighbours.</summary>
		private static double EmptyY(Series s, int i)
		{
			int a = i - 1, b = i + 1;
			while (a >= 0 && IsEmptyPoint(s.Points[a])) a--;
			while (b < s.Points.Count && IsEmptyPoint(s.Points[b])) b++;
			if (a >= 0 && b < s.Points.Count) return (s.Points[a].YValues[0] + s.Points[b].YValues[0]) / 2;
			if (a >= 0) return s.Points[a].YValues[0];
			if (b < s.Points.Count) return s.Points[b].YValues[0];
			return double.NaN;
		}

		private void PaintSeries(Graphics g, Series s, AxisScale x, AxisScale y)
		{
			Color color = SeriesColor(s);
			float baseY = y.BasePixel;
			switch (s.ChartType)
			{
				case SeriesChartType.Column:
					using (var fill = new SolidBrush(color))
					using (Pen border = MakePen(s.BorderColor, s.BorderWidth, s.BorderDashStyle))
						foreach (RectangleF? column in ColumnRects(s, x, y))
						{
							if (column == null) continue;
							RectangleF rect = column.Value;
							g.FillRectangle(fill, rect);
							if (border != null) g.DrawRectangle(border, rect.X, rect.Y, rect.Width, rect.Height);
						}
					break;
				case SeriesChartType.Area:
				case SeriesChartType.SplineArea:
					{
						PointF[] pts = s.Points.Where(p => !IsEmptyPoint(p) && !double.IsNaN(p.XValue)).Select(p => new PointF(x.ToPixel(p.XValue), y.ToPixel(p.YValues[0]))).ToArray();
						if (pts.Length < 2) break;
						using (var path = new GraphicsPath())
						{
							path.AddLine(pts[0].X, baseY, pts[0].X, pts[0].Y);
							if (s.ChartType == SeriesChartType.SplineArea) path.AddCurve(pts, 0.5f);
							else path.AddLines(pts);
							path.AddLine(pts[pts.Length - 1].X, pts[pts.Length - 1].Y, pts[pts.Length - 1].X, baseY);
							path.CloseFigure();
							using (var fill = new SolidBrush(color))
								g.FillPath(fill, path);
							using (Pen border = MakePen(s.BorderColor, s.BorderWidth, s.BorderDashStyle))
								if (border != null) g.DrawPath(border, path);
						}
						break;
					}
				// Every chart type other than Column, Area and SplineArea (Bar, Pie, the stacked
				// and financial types and so on) is drawn as a line, whereas MS Chart draws each
				// in its own form.
				default:
					PaintLine(g, s, x, y, color);
					break;
			}
		}

		/// <summary>Line, spline and point series; empty points take the series' empty-point style.</summary>
		private void PaintLine(Graphics g, Series s, AxisScale x, AxisScale y, Color color)
		{
			int n = s.Points.Count;
			var pts = new PointF[n];
			var empty = new bool[n];
			var skip = new bool[n];
			for (int i = 0; i < n; i++)
			{
				DataPoint p = s.Points[i];
				empty[i] = IsEmptyPoint(p);
				double v = empty[i] ? EmptyY(s, i) : p.YValues[0];
				skip[i] = double.IsNaN(v) || double.IsNaN(p.XValue);
				if (!skip[i]) pts[i] = new PointF(x.ToPixel(p.XValue), y.ToPixel(v));
			}
			if (s.ChartType != SeriesChartType.Point)
			{
				DataPointCustomProperties es = s.EmptyPointStyle;
				using (Pen pen = MakePen(color, s.BorderWidth, s.BorderDashStyle))
				using (Pen emptyPen = MakePen(es.Color, es.BorderWidth, es.BorderDashStyle))
				{
					var run = new List<PointF>();
					for (int i = 0; i <= n; i++)
					{
						if (i < n && !skip[i] && !empty[i]) { run.Add(pts[i]); }
						else
						{
							if (pen != null && run.Count > 1)
							{
								if (s.ChartType == SeriesChartType.Spline) g.DrawCurve(pen, run.ToArray(), 0.5f);
								else g.DrawLines(pen, run.ToArray());
							}
							run.Clear();
						}
						if (i > 0 && i < n && !skip[i] && !skip[i - 1] && (empty[i] || empty[i - 1]) && emptyPen != null)
							g.DrawLine(emptyPen, pts[i - 1], pts[i]);
					}
				}
			}
			for (int i = 0; i < n; i++)
			{
				if (skip[i]) continue;
				DataPointCustomProperties style = empty[i] ? s.EmptyPointStyle : s.Points[i];
				MarkerStyle ms = style.MarkerStyle;
				if (ms == MarkerStyle.None && !empty[i]) ms = s.MarkerStyle;
				if (ms == MarkerStyle.None && s.ChartType == SeriesChartType.Point) ms = MarkerStyle.Circle;
				if (ms == MarkerStyle.None) continue;
				int size = style.MarkerSize > 0 ? style.MarkerSize : s.MarkerSize;
				Color mc = !style.MarkerColor.IsEmpty ? style.MarkerColor : !s.MarkerColor.IsEmpty ? s.MarkerColor : empty[i] ? style.Color : color;
				Color bc = !style.MarkerBorderColor.IsEmpty ? style.MarkerBorderColor : s.MarkerBorderColor;
				PaintMarker(g, ms, pts[i], size, mc, bc);
			}
		}

		private static void PaintMarker(Graphics g, MarkerStyle ms, PointF c, int size, Color fill, Color border)
		{
			float h = size / 2f;
			PointF[] shape;
			switch (ms)
			{
				case MarkerStyle.Cross:
					float t = Math.Max(1, size / 5f);
					shape = new[]
					{
						new PointF(c.X - t, c.Y - h), new PointF(c.X + t, c.Y - h), new PointF(c.X + t, c.Y - t), new PointF(c.X + h, c.Y - t),
						new PointF(c.X + h, c.Y + t), new PointF(c.X + t, c.Y + t), new PointF(c.X + t, c.Y + h), new PointF(c.X - t, c.Y + h),
						new PointF(c.X - t, c.Y + t), new PointF(c.X - h, c.Y + t), new PointF(c.X - h, c.Y - t), new PointF(c.X - t, c.Y - t)
					};
					break;
				// Only Cross has its own shape; Square, Diamond, Triangle and the Star styles are
				// drawn as circles, unlike MS Chart.
				default: shape = null; break;
			}
			using (var path = new GraphicsPath())
			{
				if (shape != null) path.AddPolygon(shape);
				else path.AddEllipse(c.X - h, c.Y - h, size, size);
				if (!fill.IsEmpty && fill.A > 0)
					using (var b = new SolidBrush(fill)) g.FillPath(b, path);
				if (!border.IsEmpty && border.A > 0)
					using (var p = new Pen(border)) g.DrawPath(p, path);
			}
		}

		/// <summary>Where an annotation's anchor point lies, on the annotation's axes or else its series' axes.</summary>
		private bool AnchorOf(Annotation a, out PointF at, out RectangleF plot)
		{
			at = PointF.Empty;
			plot = RectangleF.Empty;
			DataPoint p = a.AnchorDataPoint;
			if (p == null || p.Series == null || !Series.Contains(p.Series)) return false;
			ChartArea area = AreaOf(p.Series);
			if (area == null) return false;
			AxisScale x, y;
			if (!m_scales.TryGetValue(a.AxisX ?? area.AxisX, out x)) return false;
			if (!m_scales.TryGetValue(a.AxisY ?? (p.Series.YAxisType == AxisType.Secondary ? area.AxisY2 : area.AxisY), out y)) return false;
			plot = m_plots[x.Area];
			double v = p.YValues[0];
			if (double.IsNaN(p.XValue) || double.IsNaN(v)) return false;
			at = new PointF(x.ToPixel(p.XValue), y.ToPixel(v));
			return true;
		}

		private void PaintAnnotations(Graphics g, Rectangle bounds)
		{
			foreach (Annotation a in Annotations)
			{
				PointF at;
				RectangleF plot;
				if (!AnchorOf(a, out at, out plot)) continue;
				GraphicsState state = g.Save();
				ChartArea clip = string.IsNullOrEmpty(a.ClipToChartArea) ? null : ChartAreas.FindByName(a.ClipToChartArea);
				if (clip != null && m_plots.ContainsKey(clip)) g.SetClip(m_plots[clip]);
				Font f = a.Font ?? Font;
				var line = a as VerticalLineAnnotation;
				var callout = a as CalloutAnnotation;
				var text = a as TextAnnotation;
				if (line != null)
				{
					using (Pen p = MakePen(a.LineColor, a.LineWidth, ChartDashStyle.Solid))
						if (p != null)
							g.DrawLine(p, at.X, line.IsInfinitive ? plot.Top : at.Y, at.X, plot.Bottom);
				}
				else if (callout != null)
				{
					SizeF sz = g.MeasureString(callout.Text, f);
					// The text sits up and to the right of the anchor, or to the left where the right has no room.
					float tx = at.X + 10 + sz.Width <= bounds.Right ? at.X + 10 : at.X - 10 - sz.Width;
					float ty = Math.Max(bounds.Top, at.Y - 10 - sz.Height);
					var r = new RectangleF(tx, ty, sz.Width, sz.Height);
					if (!a.BackColor.IsEmpty && a.BackColor.A > 0)
						using (var b = new SolidBrush(a.BackColor)) g.FillRectangle(b, r);
					using (Pen p = MakePen(a.LineColor, a.LineWidth, ChartDashStyle.Solid))
						if (p != null)
						{
							float ux = tx > at.X ? r.Left : r.Right;
							// Only SimpleLine differs: Cloud, Ellipse, RoundedRectangle,
							// Borderline and the other callout styles draw as a plain rectangle,
							// unlike MS Chart, which draws each shape.
							if (callout.CalloutStyle == CalloutStyle.SimpleLine)
								g.DrawLine(p, r.Left, r.Bottom, r.Right, r.Bottom);
							else
								g.DrawRectangle(p, r.X, r.Y, r.Width, r.Height);
							g.DrawLine(p, at.X, at.Y, ux, r.Bottom);
						}
					using (var b = new SolidBrush(a.ForeColor)) g.DrawString(callout.Text, f, b, r.Location);
				}
				else if (text != null && !string.IsNullOrEmpty(text.Text))
				{
					// The anchor is the bottom centre of the text.
					SizeF sz = g.MeasureString(text.Text, f);
					var r = new RectangleF(at.X - sz.Width / 2, at.Y - sz.Height, sz.Width, sz.Height);
					r.X = Math.Max(bounds.Left, Math.Min(bounds.Right - sz.Width, r.X));
					r.Y = Math.Max(bounds.Top, r.Y);
					if (!a.BackColor.IsEmpty && a.BackColor.A > 0)
						using (var b = new SolidBrush(a.BackColor)) g.FillRectangle(b, r);
					using (var b = new SolidBrush(a.ForeColor)) g.DrawString(text.Text, f, b, r.Location);
				}
				g.Restore(state);
			}
		}
	}
}
