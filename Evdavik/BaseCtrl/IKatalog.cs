/*
 * Declares two lookup contracts: an enumerable catalogue of named objects that is read by name,
 * filled from catalogue elements and cleared, and a string lookup by child name.
 */
namespace Evdavik.BaseCtrl
{
	public interface IKatalog : System.Collections.Generic.IEnumerable<System.Collections.Generic.KeyValuePair<string, object>> {
	    object this[string name] { get; }
	    void Add(System.Collections.Generic.IEnumerable<Evdavik.GlobalRes.IKatalogElement> elements);
	    void Clear();
	}
	public interface IHelpPage {
	    string this[string child] { get; }
	}
}
