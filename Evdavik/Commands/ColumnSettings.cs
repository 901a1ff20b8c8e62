/*
 * Holds one column's saved layout: visibility, width, display index and sort state, where -1 in
 * width or index means not set. AlterSort cycles the sort: an unsorted column becomes sorted and
 * keeps its direction, while a sorted one flips direction.
 */
using System.Xml.Serialization;
using System.ComponentModel;

namespace Evdavik.Commands
{
    public class ColumnSettings
    {
        public string name { get; set; }
        public bool visible { get; set; }
        public int width { get; set; }
        public int index { get; set; }
        public bool sorted { get; set; }
        public ListSortDirection direction { get; set; }

        public ColumnSettings()
        {
            width = -1;
            index = -1;
        }

        public delegate void SortChangedHandler(ColumnSettings sender);
        public event SortChangedHandler SortChanged;

        public void AlterSort()
        {
            // Direction defaults to Ascending, the enum's zero value, so the first call sorts
            // ascending and later calls alternate.
            if (!sorted)
                sorted = true;
            else
            {
                if (direction == ListSortDirection.Ascending)
                    direction = ListSortDirection.Descending;
                else
                    direction = ListSortDirection.Ascending;
            }

            // Raised on every call, including the first one that only turns sorting on.
            if (SortChanged != null)
                SortChanged(this);
        }
    }
}
