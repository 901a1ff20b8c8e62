/*
 * Formats numbers for display by scaling them by a power of ten, rounding to a digit count and
 * appending a unit. TryParse undoes these steps when reading text back. Each format raises
 * PropertyChanged when one of its settings changes. A cluster keeps its formats in a collection
 * that subscribes to every inserted format and re-raises that format's events, with the format as
 * sender. The NumberFormats subclass adds lookups for the formats named "currency" and "percent"
 * and localized labels for the options.
 */
using System;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Globalization;
using System.Xml.Serialization;
using Evdavik.GlobalRes;

namespace teldarel.common
{
    [Flags]
    public enum NumberFormatFlag
    {
        /// <summary>
        /// Set, this flag makes format return the number without the unit.
        /// </summary>
        NF_WITHOUT_UNIT = 1
    }

    /// <summary>
    /// Ein Zahlenformat: Nachkommastellen, Zehnerpotenz der Anzeige (3 = Tsd., -2 = Prozent) und
    /// Einheit, z.B. 1500 mit exponent 3 und digits 1 gibt "1,5 Tsd. €".
    /// </summary>
    public class currency : INotifyPropertyChanged
    {
        /// <summary>
        /// With these defaults a new format is named "currency" and shows two decimals with no
        /// scaling and no exponent text.
        /// </summary>
        private string m_name = "currency";
        private string m_text = "€";
        private string m_exponenttext = string.Empty;
        private int m_digits = 2;
        private int m_exponent;

        public event PropertyChangedEventHandler PropertyChanged;

        protected void OnPropertyChanged(string name)
        {
            if (PropertyChanged != null)
                PropertyChanged(this, new PropertyChangedEventArgs(name));
        }

        public string name
        {
            get { return m_name; }
            // Each setter raises PropertyChanged only on a real change, so assigning the current
            // value raises nothing.
            set { if (m_name != value) { m_name = value; OnPropertyChanged("name"); } }
        }

        public string text
        {
            get { return m_text; }
            set { if (m_text != value) { m_text = value; OnPropertyChanged("text"); } }
        }

        public string exponenttext
        {
            get { return m_exponenttext; }
            set { if (m_exponenttext != value) { m_exponenttext = value; OnPropertyChanged("exponenttext"); } }
        }

        public int digits
        {
            get { return m_digits; }
            set { if (m_digits != value) { m_digits = value; OnPropertyChanged("digits"); } }
        }

        public int exponent
        {
            get { return m_exponent; }
            set { if (m_exponent != value) { m_exponent = value; OnPropertyChanged("exponent"); } }
        }

        /// <summary>
        /// Einheit wie angezeigt: Potenztext und Währungstext, durch ein Leerzeichen getrennt.
        /// </summary>
        internal string unit
        {
            // Trim drops the joining space when a part is empty. Exponenttext "" with text "%"
            // gives "%", and both empty give "", in which case format adds no unit.
            get { return (m_exponenttext + " " + m_text).Trim(); }
        }

        public string format(double value)
        {
            // Flag 0 means no flags, so the unit is appended.
            return format(value, 0);
        }

        public string format(double value, NumberFormatFlag flag)
        {
            // Teilen bzw. Multiplizieren mit der ganzzahligen Potenz, damit 0.05 als 5 erscheint.
            double scale = Math.Pow(10, Math.Abs(m_exponent));
            // Exponent 0 gives scale 1 and leaves the value unchanged. Exponent 3 turns 2500000
            // into 2500.
            double shown = m_exponent >= 0 ? value / scale : value * scale;
            // Negative digit counts are clamped to 0. The "N" format uses the current culture's
            // group and decimal separators, so 1234.5 with 2 digits appears as "1.234,50" in a
            // German culture.
            string s = shown.ToString("N" + Math.Max(0, m_digits), CultureInfo.CurrentCulture);
            if ((flag & NumberFormatFlag.NF_WITHOUT_UNIT) != 0 || unit.Length == 0) return s;
            return s + " " + unit;
        }

        /// <summary>
        /// Liest eine Zahl in diesem Format, mit oder ohne Einheit, und rechnet die Potenz zurück.
        /// </summary>
        public bool TryParse(string s, out double value)
        {
            // On failure the out value stays NaN.
            value = double.NaN;
            if (s == null) return false;
            s = s.Trim();
            // The full unit is tried first, then the text alone, then the exponent text alone, and
            // only the first match is stripped. Empty parts are skipped, because every string ends
            // with "".
            foreach (string u in new string[] { unit, m_text, m_exponenttext })
                if (u.Length != 0 && s.EndsWith(u))
                {
                    s = s.Substring(0, s.Length - u.Length).Trim();
                    break;
                }
            double d;
            // NumberStyles.Number accepts a sign, group separators and decimals, and AllowExponent
            // also admits forms like "1e3".
            if (!double.TryParse(s, NumberStyles.Number | NumberStyles.AllowExponent, CultureInfo.CurrentCulture, out d))
                return false;
            double scale = Math.Pow(10, Math.Abs(m_exponent));
            // This is the inverse of format. With exponent 3, "1,5" gives 1500, and with exponent
            // -2, "5" gives 0.05.
            value = m_exponent >= 0 ? d * scale : d / scale;
            return true;
        }
    }

    /// <summary>
    /// Eine Gruppe von Zahlenformaten, nach Namen abrufbar ("currency", "percent").
    /// </summary>
    public class NumberFormatCluster
    {
        private FormatList m_formats;

        public event PropertyChangedEventHandler PropertyChanged;

        public NumberFormatCluster()
        {
            // The list needs its owner so that InsertItem can subscribe each new format to that
            // owner's forwarding handler.
            m_formats = new FormatList(this);
        }

        /// <summary>
        /// Liefert das Format des Namens oder null.
        /// </summary>
        public currency this[string name]
        {
            get
            {
                // A linear search by exact name, where the first match wins if names repeat.
                foreach (currency c in m_formats)
                    if (c.name == name) return c;
                return null;
            }
        }

        /// <summary>
        /// Auch vom XmlSerializer über Add gefüllt, so dass jedes Format seine Änderungen meldet.
        /// </summary>
        public Collection<currency> Formats
        {
            get { return m_formats; }
        }

        public void Add(currency c)
        {
            m_formats.Add(c);
        }

        void format_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            // The format is passed on as sender instead of the cluster, so listeners can cast
            // sender to currency and read its name.
            if (PropertyChanged != null)
                PropertyChanged(sender, e);
        }

        private class FormatList : Collection<currency>
        {
            private NumberFormatCluster m_owner;

            public FormatList(NumberFormatCluster owner)
            {
                m_owner = owner;
            }

            protected override void InsertItem(int index, currency item)
            {
                base.InsertItem(index, item);
                // The subscription is made on every insertion, including Add through the cluster
                // and through Formats.
                item.PropertyChanged += m_owner.format_PropertyChanged;
            }
        }
    }

    public class NumberFormats : NumberFormatCluster
    {
        [XmlIgnore]
        public currency currency
        {
            // Null when no format with that name has been added.
            get { return this["currency"]; }
        }

        [XmlIgnore]
        public currency percent
        {
            get { return this["percent"]; }
        }

        /// <summary>
        /// Bezeichnung eines Formates für die Auswahl in den Optionen.
        /// </summary>
        public string GetLabel(string name)
        {
            if (name == "currency") return Localized.Strings["Settings.Currency"];
            if (name == "percent") return Localized.Strings["Settings.Percent"];
            // Any other name serves as its own label.
            return name;
        }
    }
}
