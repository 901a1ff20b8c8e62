// Stand-in for MS Chart (System.Windows.Forms.DataVisualization), written for this project because
// Mono's assembly is a shell: the chart control with its areas, series, titles and annotations.
using System.Collections.ObjectModel;
using System.Drawing;

namespace System.Windows.Forms.DataVisualization.Charting
{
	public class Title
	{
		public Title(string text)
		{
			Text = text;
		}

		public string Text { get; set; } = string.Empty;
		public Font Font { get; set; }
	}

	public class TitleCollection : Collection<Title>
	{
		public Title Add(string text)
		{
			var t = new Title(text);
			Add(t);
			return t;
		}
	}

	public class BorderSkin
	{
		public BorderSkinStyle SkinStyle { get; set; } = BorderSkinStyle.None;
		public Color BorderColor { get; set; } = Color.Black;
		public int BorderWidth { get; set; } = 1;
		public ChartDashStyle BorderDashStyle { get; set; } = ChartDashStyle.NotSet;
		public Color PageColor { get; set; } = Color.White;
	}

	public partial class Chart : Control
	{
		public Chart()
		{
			ChartAreas = new ChartAreaCollection(this);
			SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.UserPaint | ControlStyles.ResizeRedraw, true);
			BackColor = Color.White;
			Size = new Size(300, 300);
		}

		public ChartAreaCollection ChartAreas { get; }
		public SeriesCollection Series { get; } = new SeriesCollection();
		public TitleCollection Titles { get; } = new TitleCollection();
		public AnnotationCollection Annotations { get; } = new AnnotationCollection();
		public BorderSkin BorderSkin { get; } = new BorderSkin();
		public ChartDashStyle BorderlineDashStyle { get; set; } = ChartDashStyle.NotSet;
		public Color BorderlineColor { get; set; } = Color.White;
		public int BorderlineWidth { get; set; } = 1;

		/// <summary>The series are filled by code, not from a data source: this repaints.</summary>
		public void DataBind()
		{
			Invalidate();
		}

		protected override void OnPaint(PaintEventArgs e)
		{
			PaintChart(e.Graphics, ClientRectangle);
			base.OnPaint(e);
		}

	}
}
