/*
 * Edits a triangle distribution with an added rest share: the constructor fills the labels, then
 * binds four input boxes to the Min, Mod, Max and Rest properties of IllustrateDreieckRest through
 * one FormattedBinder. Each box is paired with its own format label.
 */
#region

using System.Windows.Forms;
using teldarel.common;
using Evdavik.BaseCtrl;
using Evdavik.GlobalRes;

#endregion

namespace Evdavik.Distribution
{
   public partial class EditorDreieckRest : EditControl
   {
      public EditorDreieckRest()
      {
         InitializeComponent();
         // Labels are filled once here, before the bindings are created.
         OnCultureChanged();
         // Binden
         m_binder = new FormattedBinder(typeof (IllustrateDreieckRest));
         m_binder.AddBinding(Min, "Min", cur1, "currency");
         // The box named hoehe is bound to the Mod property.
         m_binder.AddBinding(hoehe, "Mod", cur2, "currency");
         m_binder.AddBinding(Max, "Max", cur3, "currency");
         // Rest takes a percent format; its box accepts only 0 to 50, and empty input reads as
         // NaN.
         m_binder.AddBinding(Rest, "Rest", cur4, "percent");
      }

      protected override void OnCultureChanged()
      {
         var S = Localized.Strings;
         LMin.Text = S["Szenario.Dreieck.Min"];
         LMax.Text = S["Szenario.Dreieck.Max"];
         LHoehe.Text = S["Szenario.Dreieck.Hoehe"];
         LRest.Text = S["Szenario.Dreieck.Rest"];
      }
   }
}
