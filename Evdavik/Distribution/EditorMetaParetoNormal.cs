/*
 * Edits a meta normal-Pareto illustration. Expected value, deviation, quantile bound and exponent
 * are each bound as a Cabinet to their own text control. Labels follow the resource culture for as
 * long as the control lives.
 */
#region

using System.Windows.Forms;
using teldarel.common;
using Evdavik.GlobalRes;

#endregion

namespace Evdavik.Distribution
{
   /// <summary>
   /// Meta-Variante von EditorParetoNormal: Erwartungswert, Streuung, Quantil und Exponent sind
   /// je ein Cabinet.
   /// </summary>
   public partial class EditorMetaParetoNormal : UserControl, IDistributionControl
   {
      private VerteilungMetaParetoNormal m_param;

      public EditorMetaParetoNormal()
      {
         InitializeComponent();
         // Lokalisierung
         Resources.ResourceCultureChanged += OnCultureChanged;
         // Removes the handler on dispose, so the event no longer holds the disposed control.
         Disposed += delegate { Resources.ResourceCultureChanged -= OnCultureChanged; };
         // Applies the current culture once. It needs the labels created by InitializeComponent.
         OnCultureChanged();
      }

      public void OnCultureChanged()
      {
         var S = Localized.Strings;
         LHoehe.Text = S["Szenario.Normal.EW"];
         LStreuung.Text = S["Szenario.Normal.StdAbw"];
         LParetoFrom.Text = S["Szenario.NormalPareto.Grenze"];
         LParetoApply.Text = S["Szenario.NormalPareto.Apply"];
         LExponent.Text = S["Szenario.NormalPareto.Exponent"];
      }

      public void SetParameter(Illustration value, NumberFormatCluster nfc)
      {
         // Other illustration types leave every field as it was.
         m_param = value as VerteilungMetaParetoNormal;
         if (m_param != null)
         {
            // Without formats or a currency entry, both unit labels keep their designer text.
            currency cur = nfc == null ? null : nfc["currency"];
            // The cabinets themselves are bound, so edits change the illustration in place.
            hoehe.Cabinet = m_param.ew;
            StdAbwAbsolute.Cabinet = m_param.DevAbsolute;
            QuantilBox.Cabinet = m_param.grenze;
            PotenzBox.Cabinet = m_param.potenz;
            if (cur != null)
            {
               cur1.Text = cur.text;
               cur2.Text = cur.text;
            }
         }
      }
   } ;
}
