/*
 * Shows a float style value as a percentage and stores the entered percentage back as a float
 * fraction.
 */
using System.Windows.Forms;
using System.Windows;
using Evdavik.GlobalRes;

namespace Evdavik.Styles
{
    public class SinglePercentStyler : NumberStyler
    {
        public SinglePercentStyler(Control owner)
            : base(owner)
        {

        }

        protected override void SetData(object value)
        {
            // The value must be a boxed float, and 0.5f becomes 50 before formatting.
            value = (float)value * 100;

            if (m_format != null)
                m_owner.Text = ((float)value).ToString(m_format);
            else
                m_owner.Text = value.ToString();
        }

        protected override void GetData(ref bool Cancel)
        {
            //haben wir eine Kommazahl
            double number;
            if (double.TryParse(m_owner.Text, out number))
            {
                // The text is turned back into a fraction, 50 becoming 0.5, and is stored as a
                // float.
                number /= 100;
                // Both sides are compared as floats, so a parsed fraction that differs only beyond
                // float precision does not count as a change.
                if ((float)m_data.Value != (float)number)
                {
                    m_data.Value = (float)number;
                    UpdateFont();
                }
                Cancel = false;
            }
            else
            {
                System.Windows.Forms.MessageBox.Show("Kein gültiger Eingabe Wert! Bitte geben Sie eine Kommazahl ein."
                    , "Ungültige Eingabe!", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                Cancel = true;
            }
            UpdateFont();
        }
    }
}
