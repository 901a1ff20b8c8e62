using System.Collections.Specialized;
using System.Drawing;

namespace Evdavik.BaseCtrl
{
	public class NameColorCollection : NameObjectCollectionBase
	{
		/// Indexer to allow you to set/get directly to the object
		/// using the [] operator 
		public Color this[string name] {
			set { this.BaseSet(name, value); }
			get {
				object color = this.BaseGet(name);
				// An unknown name reads as Color.Empty, so it cannot be told apart from a stored
				// Empty colour.
				if (color == null) {
					return Color.Empty;
				} else {
					return ((Color)color);
				}
			}
		}
	}
}
