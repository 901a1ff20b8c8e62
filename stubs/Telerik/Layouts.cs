// Stand-in for Telerik UI for WinForms, written for this project: layout panels. GridLayout places
// each child in the cell named by its GridLayout.ColumnIndexProperty/RowIndexProperty values;
// columns and rows are auto-sized (the only sizing the program uses): each takes its largest
// child, and the last column takes the rest of the width.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace Telerik.WinControls.Layouts
{
    /// <summary>An element that only arranges its children.</summary>
    public class LayoutPanel : RadElement
    {
    }

    /// <summary>
    /// This stub's enum has only AutoSize, unlike Telerik's GridLayoutSizingType, which also offers
    /// Fixed and Proportional sizing; for the same reason the column and row classes here carry no
    /// size settings.
    /// </summary>
    public enum GridLayoutSizingType
    {
        AutoSize
    }

    public class GridLayoutColumn
    {
        public GridLayoutSizingType SizingType { get; set; }
    }

    public class GridLayoutRow
    {
        public GridLayoutSizingType SizingType { get; set; }
    }

    public class GridLayout : LayoutPanel
    {
        public static readonly RadProperty ColumnIndexProperty = RadProperty.Register(0);
        public static readonly RadProperty RowIndexProperty = RadProperty.Register(0);

        public GridLayout(int columns, int rows)
        {
            for (int i = 0; i < columns; i++) Columns.Add(new GridLayoutColumn());
            for (int i = 0; i < rows; i++) Rows.Add(new GridLayoutRow());
        }

        public List<GridLayoutColumn> Columns { get; } = new List<GridLayoutColumn>();

        public List<GridLayoutRow> Rows { get; } = new List<GridLayoutRow>();

        float[] desiredWidths = new float[0], desiredHeights = new float[0];

        int Col(RadElement e) => Math.Max(0, Math.Min(Columns.Count - 1, (int)e.GetValue(ColumnIndexProperty)));
        int Row(RadElement e) => Math.Max(0, Math.Min(Rows.Count - 1, (int)e.GetValue(RowIndexProperty)));

        protected override SizeF MeasureOverride(SizeF availableSize)
        {
            desiredWidths = new float[Columns.Count];
            desiredHeights = new float[Rows.Count];
            var big = new SizeF(float.MaxValue / 4, float.MaxValue / 4);
            foreach (RadElement child in Children)
            {
                child.Measure(big);
                if (Columns.Count == 0 || Rows.Count == 0) continue;
                int c = Col(child), r = Row(child);
                desiredWidths[c] = Math.Max(desiredWidths[c], child.DesiredSize.Width);
                desiredHeights[r] = Math.Max(desiredHeights[r], child.DesiredSize.Height);
            }
            Padding p = Padding;
            return new SizeF(desiredWidths.Sum() + p.Horizontal, desiredHeights.Sum() + p.Vertical);
        }

        static float[] Sizes(int count, float[] desired, float total, bool fillLast)
        {
            var sizes = new float[count];
            float used = 0;
            for (int i = 0; i < count; i++)
            {
                sizes[i] = i < desired.Length ? desired[i] : 0;
                used += sizes[i];
            }
            if (fillLast && count > 0)
                sizes[count - 1] += Math.Max(0, total - used);
            return sizes;
        }

        protected override SizeF ArrangeOverride(SizeF finalSize)
        {
            Padding p = Padding;
            float[] widths = Sizes(Columns.Count, desiredWidths, finalSize.Width - p.Horizontal, true);
            float[] heights = Sizes(Rows.Count, desiredHeights, finalSize.Height - p.Vertical, false);
            foreach (RadElement child in Children)
            {
                if (Columns.Count == 0 || Rows.Count == 0) { child.Arrange(RectangleF.Empty); continue; }
                int c = Col(child), r = Row(child);
                float x = p.Left, y = p.Top;
                for (int i = 0; i < c; i++) x += widths[i];
                for (int i = 0; i < r; i++) y += heights[i];
                child.Arrange(new RectangleF(x, y, widths[c], heights[r]));
            }
            return finalSize;
        }
    }
}
