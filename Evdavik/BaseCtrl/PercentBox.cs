/*
 * Derives from DoubleBox and adds nothing beyond calling the base constructor.
 */
using System.Diagnostics;
using System.Windows.Forms;

namespace Evdavik.BaseCtrl
{
	public class PercentBox:Evdavik.BaseCtrl.DoubleBox
	{
		[DebuggerNonUserCode()]
		public PercentBox()
			: base()
		{
		}
	}
}
