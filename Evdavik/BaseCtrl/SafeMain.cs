/*
 * Wraps another IKatalog so that reading a missing name throws an InvalidOperationException
 * instead of returning null. Adding, clearing and enumerating all throw NotImplementedException,
 * so only the indexer can be used.
 */
using System;
using System.IO;
using Evdavik.GlobalRes;
using System.Collections;
using System.Collections.Generic;

namespace Evdavik.BaseCtrl
{
	public class SafeMain: IKatalog
	{
		IKatalog m_main;

		public SafeMain(IKatalog main)
		{
			this.m_main = main;
		}

		void IKatalog.Add(System.Collections.Generic.IEnumerable<Evdavik.GlobalRes.IKatalogElement> elements)
		{
			throw new NotImplementedException();
		}

		void IKatalog.Clear()
		{
			throw new NotImplementedException();
		}

		object IKatalog.this[string name] {
			get {
				// A name whose stored object is null fails in the same way as a name that is
				// absent.
				Object value = m_main[name];
				if (value == null)
					throw new InvalidOperationException(string.Format("Config-File {0} not found in Configuration", name));
				return value;
			}
		}

		IEnumerator<KeyValuePair<string, object>> IEnumerable<KeyValuePair<string, object>>.GetEnumerator()
		{
			throw new NotImplementedException();
		}

		IEnumerator IEnumerable.GetEnumerator()
		{
			throw new NotImplementedException();
		}
	}
}
