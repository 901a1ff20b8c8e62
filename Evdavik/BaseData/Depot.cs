using System;
using System.Collections.Generic;

namespace Evdavik.BaseData
{
	public class DepotCollection
	{
		/// <summary>
		/// Static storage: every DepotCollection instance shares one set of entries, keyed ignoring
		/// case.
		/// </summary>
		private static Dictionary<string, object> m_content;
		
		static DepotCollection()
		{
			m_content = new Dictionary<string, object>(StringComparer.InvariantCultureIgnoreCase);
		}
		
		public object this[string key]
		{
			get {
				// Only a missing key triggers the request; a stored null counts as present and is
				// returned without asking again.
				if (!m_content.ContainsKey(key) && RequestDepotContent!=null)
					RequestDepotContent(key);
					
				object content;
				if (m_content.TryGetValue(key,out content)) return content;
				else return null;
			}
			set { m_content[key] = value; }
		}

		public delegate void RequestDepotContentHandler(string key);
		/// <summary>
		/// RequestDepotContentHandler is called when depot[key] has no content yet, giving the possibility to
		/// set a default item. This is intended to be used when DLLs get loaded with Assembly.Load and not by the standard mechanisms.
		/// </summary>
		public static event RequestDepotContentHandler RequestDepotContent;
	}
	
	public static class Depot
	{
		private static DepotCollection m_content;
		
		static Depot()
		{
			m_content = new DepotCollection();
		}
		
		public static DepotCollection Content
		{
			get { return m_content; }
		}
		
	}
	                         
	
	
}
