using System.CodeDom.Compiler;

namespace Evdavik.Destiny
{
	/// <summary>
	/// schreibt eine Beschreibung des Modells in den übergebenen Writer
	/// </summary>
	public interface IDumpable
	{
		/// <summary>
		/// Implementations raise Indent to nest the description of the parts they contain.
		/// </summary>
		void Dump(IndentedTextWriter writer);
	}
}
