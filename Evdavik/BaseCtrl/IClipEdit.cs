namespace Evdavik.BaseCtrl
{
	/// <summary>
	/// Interface minimale pour implémenter une application
	/// reconnaissant les méthodes Cut/Copy/Paste/Delete
	/// </summary>

	public interface IClipEdit
	{
		/// <summary>
		/// Each Can method tells whether the matching action applies right now.
		/// </summary>
		bool CanCopy();
		bool CanCut();
		bool CanDelete();
		bool CanPaste();

		void Copy();
		void Cut();
		void Delete();
		void Paste();
	}
}
