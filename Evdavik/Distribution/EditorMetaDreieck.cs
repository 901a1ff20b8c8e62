/*
 * Edits the minimum, most frequent value and maximum of a VerteilungMetaDreieck by binding one
 * CabinetTextControl to each of its Min, Mod and Max and putting the currency text from the number
 * formats next to each box. Label texts come from the localized strings, applied once at
 * construction and again on every culture change.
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
   public partial class EditorMetaDreieck : UserControl, IDistributionControl
   {
      private VerteilungMetaDreieck m_param;

      public EditorMetaDreieck()
      {
         InitializeComponent();
         // Lokalisierung
         Resources.ResourceCultureChanged += OnCultureChanged;
         // Unsubscribing on Disposed stops the resource event from still calling this control
         // after it is gone.
         Disposed += delegate { Resources.ResourceCultureChanged -= OnCultureChanged; };
         OnCultureChanged();
      }

      public void OnCultureChanged()
      {
         var S = Localized.Strings;
         LMin.Text = S["Szenario.Dreieck.Min"];
         LMax.Text = S["Szenario.Dreieck.Max"];
         LMod.Text = S["Szenario.Dreieck.Hoehe"];
      }

      public void SetParameter(Illustration value, NumberFormatCluster nfc)
      {
         // For null or any other distribution type m_param becomes null, and the boxes and unit
         // labels keep whatever they showed before.
         m_param = value as VerteilungMetaDreieck;
         if (m_param != null)
         {
            currency cur = nfc["currency"];

            Min.Cabinet = m_param.Min;
            Max.Cabinet = m_param.Max;
            Mod.Cabinet = m_param.Mod;

            cur1.Text = cur.text;
            cur2.Text = cur.text;
            cur3.Text = cur.text;
         }
      }
   } ;
}
