/*
 * Keeps an ordered list of zoom areas that XML serialization writes as repeated Area elements.
 * SortAndDelete reorders the list to follow a given list of names and drops every area not named.
 */
using System.Collections.Generic;
using System.Xml.Serialization;

namespace Evdavik.Commands
{
  public class NamedAreas
  {
    protected List<ZoomArea> m_namedAreas;

    public NamedAreas()
    {
      m_namedAreas = new List<ZoomArea>();
    }

    [XmlElement("Area")]
    public ZoomArea[] Areas
    {
      // The getter returns a new array, so changing it does not change the list; setting null just
      // empties the list.
      get { return m_namedAreas.ToArray(); }
      set
      {
        m_namedAreas.Clear();
        if (value != null)
          m_namedAreas.AddRange(value);
      }
    }

    public string[] Names
    {
      get
      {
        // The names come out in list order, one for each area, including duplicates.
        string[] res = new string[m_namedAreas.Count];
        for (int i = 0; i < m_namedAreas.Count; i++)
          res[i] = m_namedAreas[i].Name;
        return res;

      }
    }

    public void Add(ZoomArea area)
    {
      m_namedAreas.Add(area);
    }

    /// <summary>
    /// Names match case-insensitively, and each name takes the first remaining match, which is then
    /// removed so a repeated name picks the next one. For example, areas A, B and b with names
    /// ["b", "a"] give B then A, and the second b is dropped.
    /// </summary>
    public void SortAndDelete(string[] names)
    {
      List<ZoomArea> newList = new List<ZoomArea>();
      for (int i = 0; i < names.Length; i++)
      {
        for (int k = 0; k < m_namedAreas.Count; k++)
        {
          if (string.Compare(m_namedAreas[k].Name, names[i], true) == 0)
          {
            newList.Add(m_namedAreas[k]);
            m_namedAreas.RemoveAt(k);
            break;
          }
        }
      }
      m_namedAreas = newList;
    }
  }
}
