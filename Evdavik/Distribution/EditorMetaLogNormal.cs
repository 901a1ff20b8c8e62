/*
 * Edits the expected value and standard deviation of a VerteilungMetaNormal. SetParameter binds
 * one CabinetTextControl to each of ew and DevAbsolute and labels both with the currency text.
 * Label texts come from the localized strings and are refreshed on every culture change until the
 * control is disposed.
 */
#region

using System.Windows.Forms;
using teldarel.common;
using Evdavik.BaseCtrl;
using Evdavik.Controls;
using Evdavik.GlobalRes;

#endregion

namespace Evdavik.Distribution
{
   public partial class EditorMetaLogNormal : UserControl, IDistributionControl
   {
      private VerteilungMetaNormal m_param;

      public EditorMetaLogNormal()
      {
         InitializeComponent();
         // Lokalisierung
         Resources.ResourceCultureChanged += OnCultureChanged;
         Disposed += delegate { Resources.ResourceCultureChanged -= OnCultureChanged; };
         OnCultureChanged();
      }

      public void OnCultureChanged()
      {
         var S = Localized.Strings;
         LHoehe.Text = S["Szenario.Normal.EW"];
         LStreuung.Text = S["Szenario.Normal.StdAbw"];
      }

      public void SetParameter(Illustration value, NumberFormatCluster nfc)
      {
         // A null or non-VerteilungMetaNormal value leaves the previous bindings and unit texts in
         // place.
         m_param = value as VerteilungMetaNormal;
         if (m_param != null)
         {
            currency cur = nfc["currency"];
            hoehe.Cabinet = m_param.ew;

            // The deviation is bound as an absolute amount, which is why it also gets the currency
            // label.
            StdAbwAbsolute.Cabinet = m_param.DevAbsolute;
            cur1.Text = cur.text;
            cur2.Text = cur.text;
         }
      }
   } ;
}
