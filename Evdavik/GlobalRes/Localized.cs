using System;
using System.Collections.Generic;
using System.Globalization;
using System.Resources;

namespace Evdavik.GlobalRes
{
    /// <summary>
    /// The string table of the Evdavik libraries (Strings.resx beside this file), read for the
    /// current UI culture.
    /// </summary>
    public class LocalizedStrings
    {
        private readonly ResourceManager m_rm = new ResourceManager("Evdavik.GlobalRes.Strings", typeof(LocalizedStrings).Assembly);

        /// <summary>
        /// When set, a missing key gives the key itself instead of throwing KeyNotFoundException.
        /// </summary>
        public bool NoMissingKeyException { get; set; }

        public string this[string key]
        {
            get
            {
                string s = m_rm.GetString(key, CultureInfo.CurrentUICulture);
                if (s != null)
                    return s;
                if (NoMissingKeyException)
                    return key;
                throw new KeyNotFoundException(string.Format("Missing string resource '{0}'", key));
            }
        }
    }

    public static class Localized
    {
        public static readonly LocalizedStrings Strings = new LocalizedStrings();
    }
}
