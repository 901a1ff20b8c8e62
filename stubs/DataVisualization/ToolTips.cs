// Stand-in for MS Chart (System.Windows.Forms.DataVisualization), written for this project because
// Mono's assembly is a shell: tool tips of points, series and annotations under the mouse.
using System.Drawing;
using System.Text.RegularExpressions;

namespace System.Windows.Forms.DataVisualization.Charting
{
	public partial class Chart
	{
		private ToolTip m_tip;
		private string m_tipText;

		/// <summary>Fills #VAL, #VALY, #VALX (each with an optional {format}) and #SERIESNAME.</summary>
		private static string Keywords(string text, Series s, DataPoint p)
		{
			// Only #VALX, #VALY, #VAL and #SERIESNAME are replaced here; other MS Chart keywords
			// such as #INDEX or #PERCENT stay as literal text, whereas MS Chart fills them in.
			return Regex.Replace(text, @"#(VALX|VALY|VAL|SERIESNAME)(\{([^}]*)\})?", m =>
			{
				string key = m.Groups[1].Value, format = m.Groups[3].Value;
				if (key == "SERIESNAME") return s.Name;
				double v = key == "VALX" ? p.XValue : p.YValues[0];
				if (key == "VALX" && s.XValueType == ChartValueType.DateTime)
					return DateTime.FromOADate(v).ToString(format.Length > 0 ? format : "d");
				return format.Length > 0 ? v.ToString(format) : v.ToString();
			});
		}

		/// <summary>The tool tip at a mouse position, or null.</summary>
		private string ToolTipAt(Point m)
		{
			for (int k = Annotations.Count - 1; k >= 0; k--)
			{
				Annotation a = Annotations[k];
				PointF at;
				RectangleF plot;
				// Only vertical line annotations show their tool tip here; MS Chart shows that of
				// any annotation.
				if (!string.IsNullOrEmpty(a.ToolTip) && a is VerticalLineAnnotation && AnchorOf(a, out at, out plot) && Math.Abs(m.X - at.X) <= 3 && m.Y >= plot.Top && m.Y <= plot.Bottom)
					return a.ToolTip;
			}
			for (int k = Series.Count - 1; k >= 0; k--)
			{
				Series s = Series[k];
				ChartArea area = AreaOf(s);
				AxisScale x, y;
				if (area == null || !m_scales.TryGetValue(area.AxisX, out x) || !m_scales.TryGetValue(s.YAxisType == AxisType.Secondary ? area.AxisY2 : area.AxisY, out y)) continue;
				RectangleF?[] columns = s.ChartType == SeriesChartType.Column ? ColumnRects(s, x, y) : null;
				for (int i = 0; i < s.Points.Count; i++)
				{
					DataPoint p = s.Points[i];
					if (IsEmptyPoint(p) || double.IsNaN(p.XValue)) continue;
					bool hit;
					if (columns != null)
					{
						RectangleF c = columns[i].Value;
						hit = m.X >= c.Left && m.X <= c.Right && m.Y >= c.Top && m.Y <= c.Bottom;
					}
					else
					{
						float px = x.ToPixel(p.XValue), py = y.ToPixel(p.YValues[0]);
						hit = Math.Abs(m.X - px) <= 5 && Math.Abs(m.Y - py) <= 5;
					}
					if (!hit) continue;
					string text = !string.IsNullOrEmpty(p.ToolTip) ? p.ToolTip : s.ToolTip;
					if (!string.IsNullOrEmpty(text)) return Keywords(text, s, p);
				}
			}
			return null;
		}

		protected override void OnMouseMove(MouseEventArgs e)
		{
			base.OnMouseMove(e);
			string text = ToolTipAt(e.Location);
			if (text == m_tipText) return;
			m_tipText = text;
			if (m_tip == null) m_tip = new ToolTip();
			if (text == null) m_tip.Hide(this);
			else m_tip.Show(text, this, e.X + 12, e.Y + 12);
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing && m_tip != null) m_tip.Dispose();
			base.Dispose(disposing);
		}
	}
}
