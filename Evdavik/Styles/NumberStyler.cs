/*
 * Base for the numeric stylers. It right-aligns the text box, which moves the red marker to the
 * top-left corner, and holds the optional Format string used by SetData.
 */
using System.Windows.Forms;
using Evdavik.GlobalRes;

namespace Evdavik.Styles
{
    public abstract class NumberStyler : TextStyler
    {
        protected string m_format;

        public NumberStyler(Control owner) : base(owner)
        {
            (m_owner as System.Windows.Forms.TextBox).TextAlign = HorizontalAlignment.Right;
        }

        public string Format
        {
            get { return m_format; }
            set { m_format = value; }
        }
    }
}
