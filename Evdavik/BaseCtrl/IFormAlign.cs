using System.Windows.Forms;

namespace Evdavik.BaseCtrl
{
	/// <summary>
	/// Interface pour la sauvegarde des paramètres d'affichage
	/// des Forms
	/// </summary>
	public interface IFormAlign
	{
		/// <summary>
		/// Both methods work on the caller's layout object in place and return nothing.
		/// </summary>
		void GetFormAlign(FormAlignLayout pfl);
		void SetFormAlign(FormAlignLayout pfl);
	}
}
