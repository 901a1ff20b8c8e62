using System.Windows.Forms;
using System.Drawing;
namespace Evdavik.BaseCtrl
{
	public partial class GenericJABox : GroupBox, IFormAlign
	{
		private System.ComponentModel.IContainer components;

		public GenericJABox()
		{
			//' This call is required by the Windows.Forms Designer.
			InitializeComponent();

			//' Add any initialization after the InitializeComponent() call
			m_topposition = 14;
			m_tabcount = 1;
			m_lineheight = new System.Collections.Generic.List<int>();
			this.SetStyle(ControlStyles.SupportsTransparentBackColor, true);
			this.BackColor = Color.Transparent;
		}
		//GenericJABox overrides dispose to clean up the component list.
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				if ((components != null))
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}

		[System.Diagnostics.DebuggerStepThrough()]
		private void InitializeComponent()
		{
			this.Name = "GenericJABox";
			this.Size = new Size(358, 150);
		}
	}
}
