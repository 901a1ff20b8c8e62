using System.Globalization;
using System.Windows.Forms;

namespace Evdavik.BaseCtrl
{
    /// <summary>
    /// Text box for whole numbers between MinValue and MaxValue; invalid input is shown on the ErrorProvider.
    /// </summary>
    public class IntBox : TextBox
    {
        private int m_min = int.MinValue;
        private int m_max = int.MaxValue;

        public ErrorProvider ErrorProvider { get; set; }

        public int MinValue
        {
            get { return m_min; }
            set { m_min = value; }
        }

        public int MaxValue
        {
            get { return m_max; }
            set { m_max = value; }
        }

        public void SetIntValue(int value)
        {
            Text = value.ToString(CultureInfo.CurrentCulture);
        }

        /// <summary>
        /// Leaves value unchanged and returns false when the text is no number in range.
        /// </summary>
        public bool GetIntValue(ref int value)
        {
            int v;
            bool ok = int.TryParse(Text, NumberStyles.Integer, CultureInfo.CurrentCulture, out v) && v >= m_min && v <= m_max;
            if (ErrorProvider != null)
                ErrorProvider.SetError(this, ok ? string.Empty : string.Format("{0} .. {1}", m_min, m_max));
            if (ok)
                value = v;
            return ok;
        }
    }
}
