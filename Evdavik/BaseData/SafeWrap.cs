using System;

namespace Evdavik.BaseData
{
	/// <summary>
	/// The class SafeWrap&lt;T&gt; deliver a fast wrapper to access a member of an IDocument.
	/// Be careful: the object must be present in the IDocument at life time of the wrapping object.
	/// </summary>
	public class SafeWrap<T> : FastWrap<T> where T : class
	{
		public SafeWrap(IDocument doc, string membername)
		{
			// Fails with a message naming the member instead of the dictionary's
			// KeyNotFoundException.
			if (!doc.Member.TryGetValue(membername,out m_member)) throw new InvalidOperationException(string.Format("Member {0} not part of document", membername));
		}
	}
}
