// Stand-in for Telerik UI for WinForms, written for this project: the chart view. RadChartView
// holds RadChartElement -> ChartWrapperElement -> { ChartTitleElement, CartesianPlotElement }
// (so GetChildAt(0).GetChildAt(0).GetChildAt(0) is the title). The plot draws each series scaled
// to its axes: each axis spans a rounded range around the values of the series on it (the
// vertical one from zero), with tick labels where ShowLabels is set and grid lines with ShowGrid.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Linq;
using System.Windows.Forms;
using Telerik.Charting;
using Telerik.WinControls.Paint;

namespace Telerik.Charting
{
    public enum AxisType
    {
        First,
        Second
    }

    public class ScatterDataPoint
    {
        public ScatterDataPoint(double xValue, double yValue)
        {
            XValue = xValue;
            YValue = yValue;
        }

        internal double XValue { get; }
        internal double YValue { get; }
    }
}

namespace Telerik.WinControls.UI
{
    public class CartesianArea
    {
        /// <summary>
        /// ShowGrid is internal here and reached through RadChartView.ShowGrid; in Telerik,
        /// CartesianArea.ShowGrid is public.
        /// </summary>
        internal bool ShowGrid { get; set; } = true;
    }

    public class LinearAxis
    {
        /// <summary>First: horizontal, Second: vertical.</summary>
        public AxisType AxisType { get; set; }

        public bool ShowLabels { get; set; } = true;
    }

    public class ChartSeries
    {
        public string Name { get; set; }
    }

    /// <summary>Points joined in the order given; the area between the line and zero is filled.</summary>
    public class ScatterAreaSeries : ChartSeries
    {
        public LinearAxis HorizontalAxis { get; set; }
        public LinearAxis VerticalAxis { get; set; }
        /// <summary>
        /// Adding to or clearing DataPoints does not repaint the chart in this stub, unlike
        /// Telerik, where the plot updates when a series' points change.
        /// </summary>
        public Collection<ScatterDataPoint> DataPoints { get; } = new Collection<ScatterDataPoint>();
    }

    public class ChartSeriesCollection : Collection<ChartSeries>
    {
        readonly RadChartView owner;

        internal ChartSeriesCollection(RadChartView owner)
        {
            this.owner = owner;
        }

        /// <summary>
        /// Only inserting and clearing series invalidate the view here; removing or replacing one
        /// does not, whereas Telerik redraws for any change to its series collection.
        /// </summary>
        protected override void InsertItem(int index, ChartSeries item) { base.InsertItem(index, item); owner.Invalidate(); }
        protected override void ClearItems() { base.ClearItems(); owner.Invalidate(); }
    }

    public class ChartTitleElement : LightVisualElement
    {
        public ChartTitleElement()
        {
            StretchVertically = false;
            TextAlignment = ContentAlignment.MiddleCenter;
            Padding = new Padding(0, 2, 0, 2);
        }
    }

    internal class RadChartElement : LightVisualElement
    {
        internal RadChartElement(RadChartView view)
        {
            Wrapper = new ChartWrapperElement(view);
            Children.Add(Wrapper);
        }

        internal ChartWrapperElement Wrapper { get; }
    }

    /// <summary>The title on top, the plot below it.</summary>
    internal class ChartWrapperElement : LightVisualElement
    {
        internal ChartWrapperElement(RadChartView view)
        {
            Title = new ChartTitleElement { Visibility = ElementVisibility.Collapsed };
            Plot = new CartesianPlotElement(view);
            Children.Add(Title);
            Children.Add(Plot);
        }

        internal ChartTitleElement Title { get; }

        internal CartesianPlotElement Plot { get; }

        protected override SizeF ArrangeOverride(SizeF finalSize)
        {
            float top = 0;
            if (Title.Visibility != ElementVisibility.Collapsed)
            {
                Title.Arrange(new RectangleF(0, 0, finalSize.Width, Title.DesiredSize.Height));
                top = Title.DesiredSize.Height;
            }
            Plot.Arrange(new RectangleF(0, top, finalSize.Width, Math.Max(0, finalSize.Height - top)));
            return finalSize;
        }
    }

    internal class CartesianPlotElement : LightVisualElement
    {
        static readonly Color[] Palette = { Color.FromArgb(27, 157, 222), Color.FromArgb(141, 198, 63), Color.FromArgb(255, 161, 0), Color.FromArgb(229, 20, 0) };
        readonly RadChartView view;

        internal CartesianPlotElement(RadChartView view)
        {
            this.view = view;
        }

        struct Range
        {
            public double Min, Max, Step;
            public double Scale(double v, float from, float length) => from + (v - Min) / (Max - Min) * length;
        }

        /// <summary>A range of round numbers holding min and max, split into about `ticks` steps.</summary>
        static Range Nice(double min, double max, int ticks)
        {
            if (double.IsNaN(min) || double.IsInfinity(min) || double.IsNaN(max) || double.IsInfinity(max)) { min = 0; max = 1; }
            if (max <= min) { double d = Math.Abs(min) > 0 ? Math.Abs(min) * 0.1 : 1; min -= d; max += d; }
            double raw = (max - min) / Math.Max(1, ticks);
            double mag = Math.Pow(10, Math.Floor(Math.Log10(raw)));
            double n = raw / mag;
            double step = (n <= 1 ? 1 : n <= 2 ? 2 : n <= 2.5 ? 2.5 : n <= 5 ? 5 : 10) * mag;
            return new Range { Min = Math.Floor(min / step) * step, Max = Math.Ceiling(max / step) * step, Step = step };
        }

        static string Label(double v, double step)
        {
            int decimals = step >= 1 ? 0 : (int)Math.Ceiling(-Math.Log10(step) - 1e-9);
            return v.ToString("N" + Math.Min(decimals, 6));
        }

        internal override void PaintElement(IGraphics graphics, Rectangle rectangle)
        {
            Graphics g = (Graphics)graphics.UnderlayGraphics;
            Rectangle area = Bounds;
            // Only ScatterAreaSeries are drawn; a series of any other type in the collection is
            // skipped.
            List<ScatterAreaSeries> series = view.Series.OfType<ScatterAreaSeries>().ToList();
            if (series.Count == 0 || area.Width < 20 || area.Height < 20) return;
            Font font = Font;
            var points = series.ToDictionary(s => s, s => s.DataPoints.ToList());
            var all = points.Values.SelectMany(p => p).ToList();
            if (all.Count == 0) return;

            // All series share one horizontal and one vertical range here, and only the first
            // non-null axis of each direction is read, for ShowLabels alone; Telerik gives each
            // distinct axis its own range and labels.
            LinearAxis hAxis = series.Select(s => s.HorizontalAxis).FirstOrDefault(a => a != null);
            LinearAxis vAxis = series.Select(s => s.VerticalAxis).FirstOrDefault(a => a != null);
            bool hLabels = hAxis?.ShowLabels ?? true, vLabels = vAxis?.ShowLabels ?? true;
            float lineHeight = font.GetHeight(g) + 2;

            Range y = Nice(Math.Min(0, all.Min(p => p.YValue)), Math.Max(0, all.Max(p => p.YValue)), Math.Max(2, (int)(area.Height / (lineHeight * 2))));
            float left = area.X + 4;
            if (vLabels)
                left += Math.Max(g.MeasureString(Label(y.Min, y.Step), font).Width, g.MeasureString(Label(y.Max, y.Step), font).Width) + 2;
            float bottom = area.Bottom - 4 - (hLabels ? lineHeight : 0);
            float top = area.Y + 6, right = area.Right - 8;
            if (right - left < 10 || bottom - top < 10) return;

            double xmin = all.Min(p => p.XValue), xmax = all.Max(p => p.XValue);
            Range x = Nice(xmin, xmax, 8);
            float widest = Math.Max(g.MeasureString(Label(x.Min, x.Step), font).Width, g.MeasureString(Label(x.Max, x.Step), font).Width) + 12;
            x = Nice(xmin, xmax, Math.Max(1, (int)((right - left) / widest)));
            if (hLabels)
            {
                // the outer tick labels are centred on their ticks, so the plot leaves room for their halves
                left = Math.Max(left, area.X + g.MeasureString(Label(x.Min, x.Step), font).Width / 2 + 2);
                right = Math.Min(right, area.Right - g.MeasureString(Label(x.Max, x.Step), font).Width / 2 - 2);
                if (right - left < 10) return;
            }

            bool grid = view.ShowGrid;
            using (var axisPen = new Pen(Color.FromArgb(140, 140, 140)))
            using (var gridPen = new Pen(Color.FromArgb(225, 225, 225)))
            using (var text = new SolidBrush(ForeColor))
            {
                for (double v = x.Min; v <= x.Max + x.Step / 2; v += x.Step)
                {
                    float px = (float)x.Scale(v, left, right - left);
                    if (grid) g.DrawLine(gridPen, px, top, px, bottom);
                    g.DrawLine(axisPen, px, bottom, px, bottom + 3);
                    if (hLabels)
                    {
                        string s = Label(v, x.Step);
                        SizeF sz = g.MeasureString(s, font);
                        g.DrawString(s, font, text, px - sz.Width / 2, bottom + 3);
                    }
                }
                for (double v = y.Min; v <= y.Max + y.Step / 2; v += y.Step)
                {
                    float py = (float)y.Scale(v, bottom, top - bottom);
                    if (grid) g.DrawLine(gridPen, left, py, right, py);
                    if (vLabels)
                    {
                        string s = Label(v, y.Step);
                        SizeF sz = g.MeasureString(s, font);
                        g.DrawString(s, font, text, left - sz.Width - 2, py - sz.Height / 2);
                    }
                }

                var state = g.Save();
                g.SetClip(RectangleF.FromLTRB(left, top - 1, right + 1, bottom + 1));
                g.SmoothingMode = SmoothingMode.AntiAlias;
                int index = 0;
                foreach (ScatterAreaSeries s in series)
                {
                    List<ScatterDataPoint> pts = points[s];
                    Color color = Palette[index % Palette.Length];
                    index++;
                    if (pts.Count == 0) continue;
                    float zero = (float)y.Scale(Math.Max(y.Min, Math.Min(y.Max, 0)), bottom, top - bottom);
                    var line = pts.Select(p => new PointF((float)x.Scale(p.XValue, left, right - left), (float)y.Scale(p.YValue, bottom, top - bottom))).ToList();
                    var poly = new List<PointF> { new PointF(line[0].X, zero) };
                    poly.AddRange(line);
                    poly.Add(new PointF(line[line.Count - 1].X, zero));
                    using (var fill = new SolidBrush(Color.FromArgb(150, color)))
                        g.FillPolygon(fill, poly.ToArray());
                    if (line.Count > 1)
                        using (var pen = new Pen(color, 1.5f))
                            g.DrawLines(pen, line.ToArray());
                }
                g.Restore(state);
                g.DrawLine(axisPen, left, bottom, right, bottom);
                g.DrawLine(axisPen, left, top, left, bottom);
            }
        }
    }

    public class RadChartView : RadControl
    {
        RadChartElement chartElement;
        CartesianArea area = new CartesianArea();

        public RadChartView()
        {
            Series = new ChartSeriesCollection(this);
            BackColor = Color.White;
        }

        protected override void CreateChildItems(RadElement parent)
        {
            chartElement = new RadChartElement(this);
            parent.Children.Add(chartElement);
        }

        protected override Size DefaultSize => new Size(350, 250);

        public CartesianArea AreaDesign
        {
            get => area;
            set { area = value ?? new CartesianArea(); Invalidate(); }
        }

        public bool ShowGrid
        {
            get => area.ShowGrid;
            set { area.ShowGrid = value; Invalidate(); }
        }

        public ChartSeriesCollection Series { get; }

        public string Title
        {
            get => chartElement.Wrapper.Title.Text;
            set => chartElement.Wrapper.Title.Text = value;
        }

        public bool ShowTitle
        {
            get => chartElement.Wrapper.Title.Visibility == ElementVisibility.Visible;
            set => chartElement.Wrapper.Title.Visibility = value ? ElementVisibility.Visible : ElementVisibility.Collapsed;
        }
    }
}
