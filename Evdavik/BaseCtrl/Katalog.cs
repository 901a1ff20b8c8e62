/*
 * Keeps named catalog elements in a dictionary whose keys ignore case, and turns each element into
 * its object when it is read by key or enumerated. The static constructor creates a shared Main
 * catalog and a SafeMain wrapper around it. Setting Main replaces the wrapper as well, so Main and
 * SafeMain always refer to the same catalog. Unused is a separate static dictionary of
 * UnusedElement records, and it stays null until it is assigned.
 */
using System;
using System.IO;
using System.Linq;

namespace Evdavik.BaseCtrl {
	public class UnusedElement {
		public UnusedElement() {
		}

		public string fulltype;
		public string key;
		public System.IO.Stream stream;
	}

	public class Katalog : IKatalog {
		static Katalog() {
			m_main = new Katalog();
			m_safe = new SafeMain(m_main);
		}

		public void Add(System.Collections.Generic.IEnumerable<Evdavik.GlobalRes.IKatalogElement> elements)
		{
			// Dictionary.Add throws on a name that is already present, and names that differ only
			// in case count as the same, so "Foo" after "foo" fails. Elements added before the
			// failing one stay in the catalog.
			foreach (var item in elements)
				m_katalog.Add(item.Name, item);
		}

		public void Clear()
		{
			m_katalog.Clear();
		}


		public object this[string key] {
			get {
				Evdavik.GlobalRes.IKatalogElement val;
				// A missing key gives null rather than an exception, and GetObject runs again on
				// every read.
				if (m_katalog.TryGetValue(key, out val))
					return val.GetObject();
				return null;
			}
		}


		public void Add(string key, object value)
		{
			m_katalog.Add(key, new Evdavik.GlobalRes.GenericKatalogElement(key, value));
		}

		System.Collections.Generic.IEnumerator<System.Collections.Generic.KeyValuePair<string, object>> System.Collections.Generic.IEnumerable<System.Collections.Generic.KeyValuePair<string, object>>.GetEnumerator()
		{
			// The query is lazy, so GetObject is called for each element only as the enumerator
			// reaches it.
			return (from x in m_katalog select new System.Collections.Generic.KeyValuePair<string, object>(x.Key, x.Value.GetObject())).GetEnumerator();
		}

		System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
		{
			return (from x in m_katalog select new System.Collections.Generic.KeyValuePair<string, object>(x.Key, x.Value.GetObject())).GetEnumerator();
		}


		public static System.Collections.Generic.Dictionary<string, UnusedElement> Unused {
			get {
				return m_unused;
			}
			set {
				m_unused = value;
			}
		}

		protected System.Collections.Generic.Dictionary<string, Evdavik.GlobalRes.IKatalogElement> m_katalog = new System.Collections.Generic.Dictionary<string, Evdavik.GlobalRes.IKatalogElement>(StringComparer.InvariantCultureIgnoreCase);
		protected static IKatalog m_main;
		protected static System.Collections.Generic.Dictionary<string, UnusedElement> m_unused;

		public static IKatalog Main {
			get { return m_main; }
			set {
				m_main = value;
				// The wrapper is rebuilt here so SafeMain never keeps reading a replaced catalog.
				m_safe = new SafeMain(value);
			}
		}

		protected static IKatalog m_safe;

		public static IKatalog SafeMain {
			get { return m_safe; }
		}
	}
}
