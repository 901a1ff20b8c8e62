/*
 * Collects the settings objects of a set of column definitions so that a sort click on one column
 * clears the sorted flag on every other column.
 */
using System.Collections.Generic;
using System.Collections.ObjectModel;

namespace Evdavik.Commands
{
  public class ColumnSettingsCollection
  {
    public Collection<ColumnSettings> m_settings;

    public ColumnSettingsCollection(IEnumerable<ColumnDefinition> definitions)
    {
      m_settings = new Collection<ColumnSettings>();
      foreach (ColumnDefinition cd in definitions)
        m_settings.Add(cd.settings);
    }

    public void OnSortClicked(int index)
    {
      // If the index matches no column, every column is cleared and none has its sort changed.
      for (int i = 0; i < m_settings.Count; i++)
      {
        if (i == index)
          m_settings[i].AlterSort();
        else
          m_settings[i].sorted = false;
      }
    }
  }
}
