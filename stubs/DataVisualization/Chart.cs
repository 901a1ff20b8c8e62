// Stand-in for MS Chart (System.Windows.Forms.DataVisualization), written for this project because
// Mono's assembly is a shell: the chart control with its areas, series, titles and annotations.
using System.Collections.ObjectModel;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;

namespace System.Windows.Forms.DataVisualization.Charting
{
	public class Title
	{
		public Title() { }

		public Title(string text)
		{
			Text = text;
		}

		public string Name { get; set; } = string.Empty;
		public string Text { get; set; } = string.Empty;
		public Font Font { get; set; }
		public Color ForeColor { get; set; } = Color.Black;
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

	public partial class Chart : Control, System.ComponentModel.ISupportInitialize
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

		public void BeginInit() { }

		public void EndInit() { }

		public void SaveImage(Stream imageStream, ChartImageFormat format)
		{
			using (Bitmap bmp = RenderBitmap())
				bmp.Save(imageStream, ToImageFormat(format));
		}

		public void SaveImage(string imageFileName, ChartImageFormat format)
		{
			using (Bitmap bmp = RenderBitmap())
				bmp.Save(imageFileName, ToImageFormat(format));
		}

		public void SaveImage(Stream imageStream, ImageFormat format)
		{
			using (Bitmap bmp = RenderBitmap())
				bmp.Save(imageStream, format);
		}

		private static ImageFormat ToImageFormat(ChartImageFormat format)
		{
			switch (format)
			{
				case ChartImageFormat.Jpeg: return ImageFormat.Jpeg;
				case ChartImageFormat.Bmp: return ImageFormat.Bmp;
				case ChartImageFormat.Gif: return ImageFormat.Gif;
				case ChartImageFormat.Tiff: return ImageFormat.Tiff;
				default: return ImageFormat.Png;
			}
		}

		/// <summary>The chart drawn at its current size.</summary>
		private Bitmap RenderBitmap()
		{
			var bmp = new Bitmap(Math.Max(1, Width), Math.Max(1, Height));
			using (Graphics g = Graphics.FromImage(bmp))
				PaintChart(g, new Rectangle(0, 0, bmp.Width, bmp.Height));
			return bmp;
		}

		protected override void OnPaint(PaintEventArgs e)
		{
			PaintChart(e.Graphics, ClientRectangle);
			base.OnPaint(e);
		}

	}
}
