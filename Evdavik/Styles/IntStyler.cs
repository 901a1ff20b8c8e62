/*
 * Shows an int style value in a right-aligned text box and accepts only whole numbers back.
 */
using System;
using System.Windows.Forms;
using System.Windows;
using Evdavik.GlobalRes;

namespace Evdavik.Styles
{
    public class IntStyler : NumberStyler
    {
        public IntStyler(Control owner) : base(owner)
        {

        }

        protected override void SetData(object value)
        {
            // The type check runs before formatting, so a double or other boxed type gives this
            // InvalidOperationException instead of a failed cast.
            if (!(value is int))
                throw new InvalidOperationException("Integer Box not supported with double value");

            if (m_format != null)
                m_owner.Text = ((int)value).ToString(m_format);
            else
                m_owner.Text = value.ToString();
        }

        protected override void GetData(ref bool Cancel)
        {
            //haben wir eine Ganzzahl
            int number;
            // Text such as 3.5, or an empty box, fails to parse and is rejected with Cancel set,
            // which keeps focus in the box.
            if (int.TryParse(m_owner.Text, out number))
            {
                // The stored value is unboxed as int, the same type SetData requires.
                if ((int)m_data.Value != number)
                {
                    m_data.Value = number;
                    UpdateFont();
                }
                Cancel = false;
            }
            else
            {
                System.Windows.Forms.MessageBox.Show("Kein gültiger Eingabe Wert! Bitte geben Sie eine Ganzzahl ein."
                    , "Ungültige Eingabe!", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                Cancel = true;
            }
        }

    }
}
