/*
 * Shows a float style value in a right-aligned text box and writes a changed value back as a
 * float.
 */
using System.Windows.Forms;
using System.Windows;
using Evdavik.GlobalRes;

namespace Evdavik.Styles
{
    public class SingleStyler : NumberStyler
    {
        public SingleStyler(Control owner)
            : base(owner)
        {

        }

        protected override void SetData(object value)
        {
            // With a format, value is unboxed as float, so a boxed double throws
            // InvalidCastException. Without a format, ToString is used.
            if (m_format != null)
                m_owner.Text = ((float)value).ToString(m_format);
            else
                m_owner.Text = value.ToString();
        }

        protected override void GetData(ref bool Cancel)
        {
            //haben wir eine Kommazahl
            double number;
            // The text is parsed as a double and stored as a float, as SetData reads it.
            if (double.TryParse(m_owner.Text, out number))
            {
                // The comparison happens after the float conversion, so text like 1.0000000001
                // against a stored 1 is not treated as a change.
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
                // Rejected text cancels validation, which keeps focus in the box.
                Cancel = true;
            }
            UpdateFont();
        }
    }
}
