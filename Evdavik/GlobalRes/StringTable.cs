using System;
using System.Drawing;
using System.Globalization;
using System.Reflection;
using System.Resources;

namespace Evdavik.GlobalRes
{
    /// <summary>
    /// A resource set of an assembly read for the current UI culture. Names are looked up ignoring
    /// case.
    /// </summary>
    public class StringTable
    {
        private readonly ResourceManager m_rm;

        public StringTable(string baseName, Assembly assembly)
        {
            m_rm = new ResourceManager(baseName, assembly);
            m_rm.IgnoreCase = true;
        }

        public string this[string key]
        {
            get { return m_rm.GetString(key, CultureInfo.CurrentUICulture); }
        }

        public Image LoadIcon(string key)
        {
            return m_rm.GetObject(key, CultureInfo.CurrentUICulture) as Image;
        }
    }
}
