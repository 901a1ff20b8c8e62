using System;
using System.Globalization;
using System.Text;

namespace Evdavik.Render
{
    /// <summary>
    /// Header and footer lines of a printout, left (0), centre (1) and right (2); stored in the
    /// settings as "Printing". Placeholders: &amp;p page, &amp;n page count, &amp;f file name,
    /// &amp;d/&amp;D short/long date, &amp;t time, &amp;w/&amp;W short/long weekday, &amp;U company,
    /// &amp;l date the file was last modified.
    /// </summary>
    public class HeaderFooter
    {
        public string[] header = new string[] { string.Empty, string.Empty, string.Empty };
        public string[] footer = new string[] { string.Empty, string.Empty, string.Empty };

        /// <summary>
        /// Replaces the placeholders of text; an unknown letter after &amp; is kept as it is.
        /// </summary>
        public static string Expand(string text, int page, int pagecount, string filename, string company, DateTime modified, DateTime now)
        {
            if (string.IsNullOrEmpty(text))
                return string.Empty;
            CultureInfo c = CultureInfo.CurrentCulture;
            StringBuilder sb = new StringBuilder();
            for (int i = 0; i < text.Length; i++)
            {
                if (text[i] != '&' || i + 1 == text.Length)
                {
                    sb.Append(text[i]);
                    continue;
                }
                i++;
                switch (text[i])
                {
                    case 'p': sb.Append(page); break;
                    case 'n': sb.Append(pagecount); break;
                    case 'f': sb.Append(filename); break;
                    case 'd': sb.Append(now.ToString("d", c)); break;
                    case 'D': sb.Append(now.ToString("D", c)); break;
                    case 't': sb.Append(now.ToString("t", c)); break;
                    case 'w': sb.Append(c.DateTimeFormat.GetAbbreviatedDayName(now.DayOfWeek)); break;
                    case 'W': sb.Append(c.DateTimeFormat.GetDayName(now.DayOfWeek)); break;
                    case 'U': sb.Append(company); break;
                    case 'l': sb.Append(modified.ToString("d", c)); break;
                    default: sb.Append('&').Append(text[i]); break;
                }
            }
            return sb.ToString();
        }
    }
}
