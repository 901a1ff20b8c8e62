/*
 * Shows a double style value in a right-aligned text box, formatted with Format when one is set. A
 * parsed double is written back only when it differs from the stored one.
 */
using System.Windows.Forms;
using System.Windows;
using Evdavik.GlobalRes;

namespace Evdavik.Styles
{
    public class DoubleStyler : NumberStyler
    {
        public DoubleStyler(Control owner)
            : base(owner)
        {

        }

        protected override void SetData(object value)
        {
            // With a format, value is unboxed as double, so a boxed int or float throws
            // InvalidCastException. Without a format, any object is shown through ToString.
            if (m_format != null)
                m_owner.Text = ((double)value).ToString(m_format);
            else
                m_owner.Text = value.ToString();
        }

        protected override void GetData(ref bool Cancel)
        {
            //haben wir eine Kommazahl
            double number;
            if (double.TryParse(m_owner.Text, out number))
            {
                // An equal number is not written, so confirming unchanged text leaves an inherited
                // value inherited.
                if ((double)m_data.Value != number)
                {
                    m_data.Value = number;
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
