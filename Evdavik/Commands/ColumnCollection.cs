/*
 * A keyed collection of column definitions, looked up by name through the comparer the caller
 * passes in. It also offers read-only views of the columns: their names, their existing settings
 * objects, fresh settings that carry only the name, and a total span.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;

namespace Evdavik.Commands
{
  public class ColumnCollection : KeyedCollection<string, ColumnDefinition>
  {
    /// <summary>
    /// The comparer decides how names are matched, for example whether lookups ignore case.
    /// </summary>
    public ColumnCollection(IEqualityComparer<string> comparer)
      : base(comparer)
    {
    }

    /// <summary>
    /// Add goes through the keyed base class, so a name already in the collection makes the
    /// constructor throw partway through the elements.
    /// </summary>
    public ColumnCollection(IEqualityComparer<string> comparer, IEnumerable<ColumnDefinition> elements) 
      : base(comparer)
    {
      foreach (ColumnDefinition cd in elements)
        Add(cd);
    }

    protected override string GetKeyForItem(ColumnDefinition item)
    {
      return item.name;
    }

    public IEnumerable<ColumnDefinition> ColumnsByName(IEnumerable<string> keys)
    {
      foreach (string key in keys)
      {
        ColumnDefinition cd;
        // Keys are trimmed before lookup, and unknown names are skipped silently, so the result
        // can be shorter than the input. The dictionary is only made by the first Add.
        if (Dictionary != null && Dictionary.TryGetValue(key.Trim(), out cd))
          yield return cd;
      }
    }

    public IEnumerable<ColumnSettings> GlobalSettings
    {
      get
      {
        foreach (ColumnDefinition cd in Items)
          yield return cd.settings;
      }
    }

    public int TotalSpan
    {
      get
      {
        int result = 0;
        foreach (ColumnDefinition cd in Items)
          result += Math.Max(1, cd.span);
        return result;
      }
    }

    public IEnumerable<ColumnSettings> NewSettings
    {
      get
      {
        // Unlike GlobalSettings, which yields each column's existing settings object, this builds
        // a new object that carries only the column name.
        foreach (ColumnDefinition cd in Items)
          yield return new ColumnSettings
          {
            name = cd.name,
          };
      }
    }

    public IEnumerable<string> GetNames()
    {
      foreach (ColumnDefinition cd in Items)
        yield return cd.name;
    }
  }
}
