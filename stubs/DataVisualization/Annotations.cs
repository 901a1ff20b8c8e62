// Stand-in for MS Chart (System.Windows.Forms.DataVisualization), written for this project because
// Mono's assembly is a shell: annotations anchored to data points.
using System.Collections.ObjectModel;
using System.Drawing;

namespace System.Windows.Forms.DataVisualization.Charting
{
	public abstract class Annotation
	{
		public DataPoint AnchorDataPoint { get; set; }
		public Axis AxisX { get; set; }
		public Axis AxisY { get; set; }
		public bool AllowMoving { get; set; }
		public bool AllowAnchorMoving { get; set; }
		public bool AllowSelecting { get; set; }
		public string ToolTip { get; set; } = string.Empty;
		public string ClipToChartArea { get; set; } = string.Empty;
		public Color ForeColor { get; set; } = Color.Black;
		public Color BackColor { get; set; } = Color.Empty;
		public Color LineColor { get; set; } = Color.Black;
		public int LineWidth { get; set; } = 1;
		public Font Font { get; set; }

		public void SetAnchor(DataPoint dataPoint)
		{
			AnchorDataPoint = dataPoint;
		}
	}

	public class TextAnnotation : Annotation
	{
		public string Text { get; set; } = string.Empty;
	}

	public class CalloutAnnotation : TextAnnotation
	{
		public CalloutStyle CalloutStyle { get; set; } = CalloutStyle.Rectangle;
	}

	public class VerticalLineAnnotation : Annotation
	{
		/// <summary>The line runs across the whole chart area.</summary>
		public bool IsInfinitive { get; set; }
	}

	public class AnnotationCollection : Collection<Annotation>
	{
	}
}
