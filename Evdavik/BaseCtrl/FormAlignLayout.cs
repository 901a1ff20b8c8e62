using System.Collections.Generic;

namespace Evdavik.BaseCtrl
{
	/// <summary>
	/// Column alignment state handed through IFormAlign controls: the widths of the enclosing
	/// boxes and the last column laid out.
	/// </summary>
	public class FormAlignLayout
	{
		public Stack<int> ParentWidth = new Stack<int>();
		public FormAlignColumn LastColumn = new FormAlignColumn();
	}

	public class FormAlignColumn
	{
		public int AbsoluteRight;
	}
}
