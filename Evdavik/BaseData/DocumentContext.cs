/*
 * Keeps arbitrary named attributes under case-insensitive keys.
 */
using System;
using System.Collections.Generic;

namespace Evdavik.BaseData
{
	public class DocumentContext
	{
		protected Dictionary<string,object> m_attributes;
	
		public DocumentContext()
		{
			m_attributes = new Dictionary<string,object>(StringComparer.InvariantCultureIgnoreCase);
		}
		
		public object this[string key]
		{
			// A missing key and a key stored as null both read as null.
			get { object attribute; if (m_attributes.TryGetValue(key,out attribute)) return attribute; else return null; }
			set { m_attributes[key] = value; }
		}
	}
}
