using System;
using System.Collections.Generic;
using System.Xml.Serialization;
using System.ComponentModel;

namespace Evdavik.Commands
{
    /// <summary>
    /// Holds one table's saved view: column layouts, checked options, checked columns, two grouping
    /// keys and a filter. PropertyChanged is raised for changes to the checked columns and the
    /// filter. The lists start empty rather than null.
    /// </summary>
    public class UserSettings : INotifyPropertyChanged
    {
        public String name;

        public List<ColumnSettings> settings;
        public List<String> checkedoptions;

        private List<string> m_checkedcolumns;
        public string[] checkedcolumns
        {
            // ToArray returns a new array, so changing it does not change the stored list.
            get { return m_checkedcolumns.ToArray(); }
            set
            {
                // Symmetric difference compared without case. Stored [a, b] with new [B, A] leaves
                // it empty, so nothing changes and no event fires. New [a] leaves {b}, so the list
                // is replaced.
                HashSet<string> delta = new HashSet<string>(m_checkedcolumns, StringComparer.InvariantCultureIgnoreCase);
                delta.SymmetricExceptWith(value);

                if (delta.Count > 0)
                {
                    m_checkedcolumns.Clear();
                    // Names are trimmed when stored; the comparison above uses the values as
                    // given.
                    foreach (string item in value)
                        m_checkedcolumns.Add(item.Trim());

                    OnNotifyPropertyChanged("checkedcolumns");
                }
            }
        }

        public String grouping1;
        public String grouping2;

        private FilterContent m_filter;
        public FilterContent Filter
        {
            get { return m_filter; }
            // Raises the event on every assignment, even when the same filter is set again.
            set
            {
                m_filter = value;
                OnNotifyPropertyChanged("Filter");
            }
        }

        public UserSettings()
        {
            settings = new List<ColumnSettings>();
            checkedoptions = new List<string>();
            m_checkedcolumns = new List<string>();
        }

        public event PropertyChangedEventHandler PropertyChanged;
        protected void OnNotifyPropertyChanged(string name)
        {
            if (PropertyChanged != null)
                PropertyChanged(this,
                    new PropertyChangedEventArgs(name));
        }
    }
}
