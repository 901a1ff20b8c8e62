namespace Evdavik.BaseData
{
	/// <summary>
	/// The class FastWrap&lt;T&gt; deliver a fast wrapper to access a member of an IDocument.
	/// Be careful: the object must be present in the IDocument at the life time of the wrapping object.
	/// However, if the document is created only once, and the member added at document creation time (extension set ot document-only),
	/// the design pattern
	///       m_bitmap = new FastWrap&lt;DocBitmap&gt;(doc,"bitmap");
	/// is very resource efficient.
	/// </summary>
	public class FastWrap<T> where T : class
	{
		protected IDocumentMember m_member;
		
		public FastWrap(IDocument doc, string membername)
		{
			// Throws KeyNotFoundException if the member is absent; the member object is captured
			// once, so later member replacement is not seen.
			m_member = doc.Member[membername];
		}
		
		private FastWrap(IDocumentMember member)
		{
			m_member = member;
		}
		
		protected FastWrap() {}
		
		public T Content
		{
			// Returns null when the value is absent or not of type T.
			get { return m_member.DataObject as T; }
		}
		
		/// <summary>
		/// This create a Wrap object only if the member is present.
		/// </summary>
		public static FastWrap<T> CreateIfPresent(IDocument doc, string membername)
		{
			IDocumentMember m;
			// Returns null instead of a wrapper when the member is absent.
			if (doc.Member.TryGetValue(membername,out m)) return new FastWrap<T>(m);
			else return null;
		}
	}
}
