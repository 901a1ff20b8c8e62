// Stand-in for Telerik UI for WinForms, written for this project: grid columns, rows and cells.
//
// Base classes for the program's own grid pieces:
// - a column derives from GridViewDataColumn; override GetCellType(row) to name its cell element
//   type (constructed with (GridViewColumn, GridRowElement)) and GetDefaultEditorType() to name
//   its editor type (a BaseGridEditor with a parameterless constructor).
// - a cell derives from GridDataCellElement: Value is the bound value, ApplyFormatString(value)
//   gives the text, PaintContent(graphics) draws it (graphics in the row's coordinates, the cell
//   at Location/Size).
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Windows.Forms;
using Telerik.WinControls.Paint;

namespace Telerik.WinControls.UI
{
    public enum GridViewAutoSizeColumnsMode
    {
        None,
        Fill
    }

    public class GridViewColumn
    {
        internal const int MinWidth = 20;

        public string Name { get; set; }

        public string HeaderText { get; set; }

        public int Width { get; set; } = 100;

        internal ContentAlignment TextAlignment { get; set; } = ContentAlignment.MiddleLeft;

        /// <summary>The cell element type for this column in the given row.</summary>
        public virtual Type GetCellType(GridViewRowInfo row) => typeof(GridDataCellElement);

        /// <summary>The editor type for this column's cells.</summary>
        public virtual Type GetDefaultEditorType() => typeof(RadTextBoxEditor);
    }

    /// <summary>A column of the bound items' property FieldName (also the column's Name).</summary>
    public class GridViewDataColumn : GridViewColumn
    {
        public GridViewDataColumn(string fieldName)
        {
            Name = fieldName;
            FieldName = fieldName;
            HeaderText = fieldName;
        }

        internal string FieldName { get; }

        /// <summary>The text a cell of this column shows for the value.</summary>
        internal virtual string FormatValue(object value) => Convert.ToString(value, CultureInfo.CurrentCulture);
    }

    public class GridViewTextBoxColumn : GridViewDataColumn
    {
        public GridViewTextBoxColumn(string fieldName) : base(fieldName) { }
    }

    /// <summary>A number, shown right-aligned with two decimals.</summary>
    public class GridViewDecimalColumn : GridViewDataColumn
    {
        public GridViewDecimalColumn(string fieldName) : base(fieldName) { TextAlignment = ContentAlignment.MiddleRight; }

        internal override string FormatValue(object value) => value is IFormattable f ? f.ToString("N2", CultureInfo.CurrentCulture) : base.FormatValue(value);
    }

    /// <summary>A bool as a check box; a click on the cell toggles it.</summary>
    public class GridViewCheckBoxColumn : GridViewDataColumn
    {
        public GridViewCheckBoxColumn(string fieldName) : base(fieldName) { TextAlignment = ContentAlignment.MiddleCenter; }

        public override Type GetCellType(GridViewRowInfo row) => typeof(GridCheckBoxCellElement);

        public override Type GetDefaultEditorType() => null;
    }

    /// <summary>A column whose value is picked from a list (DataSource with ValueMember/DisplayMember).</summary>
    public class GridViewComboBoxColumn : GridViewDataColumn
    {
        public GridViewComboBoxColumn(string fieldName) : base(fieldName) { }

        public object DataSource { get; set; }
        public string ValueMember { get; set; }
        public string DisplayMember { get; set; }

        public override Type GetDefaultEditorType() => typeof(RadDropDownListEditor);

        /// <summary>The (value, text) pairs of the list.</summary>
        internal IEnumerable<KeyValuePair<object, string>> GetItems()
        {
            if (!(DataSource is System.Collections.IEnumerable e)) yield break;
            foreach (object item in e)
            {
                object v = TypeDescriptor.GetProperties(item).Find(ValueMember, true)?.GetValue(item);
                object d = TypeDescriptor.GetProperties(item).Find(DisplayMember, true)?.GetValue(item);
                yield return new KeyValuePair<object, string>(v, Convert.ToString(d, CultureInfo.CurrentCulture));
            }
        }

        internal override string FormatValue(object value)
        {
            foreach (var p in GetItems())
                if (Equals(p.Key, value)) return p.Value;
            return base.FormatValue(value);
        }
    }

    public class GridViewColumnCollection : Collection<GridViewDataColumn>
    {
        readonly RadGridView owner;

        internal GridViewColumnCollection(RadGridView owner)
        {
            this.owner = owner;
        }

        public GridViewDataColumn this[string name] => this.FirstOrDefault(c => c.Name == name);

        protected override void InsertItem(int index, GridViewDataColumn item) { base.InsertItem(index, item); owner.OnColumnsChanged(); }
    }

    /// <summary>One bound item of the grid.</summary>
    public class GridViewRowInfo
    {
        readonly RadGridView grid;

        internal GridViewRowInfo(RadGridView grid, object item)
        {
            this.grid = grid;
            DataBoundItem = item;
        }

        internal object DataBoundItem { get; }

        public int Index => grid.Rows.IndexOf(this);

        internal bool IsCurrent => grid.CurrentRow == this;

        internal object GetValue(GridViewDataColumn column) => grid.Source.GetValue(DataBoundItem, column.FieldName);
    }

    public class GridViewRowCollection
    {
        internal List<GridViewRowInfo> Items = new List<GridViewRowInfo>();

        internal GridViewRowCollection()
        {
        }

        public int Count => Items.Count;

        public GridViewRowInfo this[int index] => Items[index];

        internal int IndexOf(GridViewRowInfo row) => Items.IndexOf(row);

        internal bool Contains(GridViewRowInfo row) => Items.Contains(row);
    }

    #region elements

    /// <summary>One row of cells; cells sit at their column's x, the row at its index's y.</summary>
    public class GridRowElement : LightVisualElement
    {
        internal GridRowElement(RadGridView grid, GridViewRowInfo row)
        {
            GridControl = grid;
            RowInfo = row;
        }

        internal RadGridView GridControl { get; }

        internal GridViewRowInfo RowInfo { get; }

        protected override SizeF MeasureOverride(SizeF availableSize) => availableSize;

        protected override SizeF ArrangeOverride(SizeF finalSize)
        {
            foreach (RadElement child in Children)
                if (child is GridDataCellElement cell)
                {
                    Rectangle r = GridControl.TableElement.ColumnRect(cell.ColumnInfo);
                    cell.Measure(new SizeF(r.Width, finalSize.Height));
                    cell.Arrange(new RectangleF(r.X, 0, r.Width, finalSize.Height));
                }
            return finalSize;
        }

        /// <summary>The row header with the current row's arrow.</summary>
        internal override void PaintElement(IGraphics graphics, Rectangle rectangle)
        {
            Rectangle h = new Rectangle(Bounds.X, Bounds.Y, GridTableElement.RowHeaderWidth, Bounds.Height);
            graphics.FillRectangle(h, SystemColors.Control);
            graphics.DrawRectangle(h, SystemColors.ControlDark);
            if (RowInfo.IsCurrent)
            {
                int cx = h.X + h.Width / 2, cy = h.Y + h.Height / 2;
                using (var b = new SolidBrush(SystemColors.ControlText))
                    ((Graphics)graphics.UnderlayGraphics).FillPolygon(b, new[] { new Point(cx - 3, cy - 5), new Point(cx + 3, cy), new Point(cx - 3, cy + 5) });
            }
        }
    }

    public class GridDataCellElement : LightVisualElement
    {
        public GridDataCellElement(GridViewColumn column, GridRowElement row)
        {
            ColumnInfo = column as GridViewDataColumn;
            RowElement = row;
            Padding = new Padding(3, 0, 3, 0);
        }

        internal GridViewDataColumn ColumnInfo { get; }

        internal GridRowElement RowElement { get; }

        internal GridViewRowInfo RowInfo => RowElement?.RowInfo;

        internal RadGridView GridControl => RowElement?.GridControl;

        /// <summary>The bound value of this cell; setting it writes it to the item.</summary>
        public virtual object Value
        {
            get => RowInfo != null && ColumnInfo != null ? RowInfo.GetValue(ColumnInfo) : null;
            set { if (RowInfo != null && ColumnInfo != null) GridControl.WriteValue(RowInfo, ColumnInfo, value); }
        }

        internal bool IsCurrent => RowInfo != null && RowInfo.IsCurrent && GridControl.CurrentColumn == ColumnInfo;

        /// <summary>Whether this element can show the given column.</summary>
        public virtual bool IsCompatible(GridViewColumn data, object context) => true;

        /// <summary>The text shown for the value.</summary>
        protected virtual string ApplyFormatString(object value) => ColumnInfo?.FormatValue(value) ?? Convert.ToString(value);

        internal override void PaintElement(IGraphics graphics, Rectangle rectangle)
        {
            Color back = RowInfo != null && RowInfo.IsCurrent ? (IsCurrent ? Color.FromArgb(255, 214, 120) : Color.FromArgb(255, 236, 190)) : SystemColors.Window;
            graphics.FillRectangle(Bounds, back);
            graphics.DrawRectangle(new Rectangle(Bounds.X - 1, Bounds.Y - 1, Bounds.Width + 1, Bounds.Height + 1), Color.FromArgb(210, 210, 210));
            PaintContent(graphics);
        }

        /// <summary>Draws the cell's text in its bounds (the graphics is in the row's coordinates).</summary>
        protected virtual void PaintContent(IGraphics graphics)
        {
            DrawText(graphics, Bounds, ApplyFormatString(Value), ColumnInfo?.TextAlignment ?? ContentAlignment.MiddleLeft);
        }
    }

    /// <summary>A check box for a bool value.</summary>
    internal class GridCheckBoxCellElement : GridDataCellElement
    {
        public GridCheckBoxCellElement(GridViewColumn column, GridRowElement row)
            : base(column, row)
        {
        }

        protected override void PaintContent(IGraphics graphics)
        {
            Rectangle b = Bounds;
            var box = new Rectangle(b.X + (b.Width - 13) / 2, b.Y + (b.Height - 13) / 2, 13, 13);
            graphics.FillRectangle(box, SystemColors.Window);
            graphics.DrawRectangle(box, SystemColors.ControlDarkDark);
            if (Value is bool v && v)
            {
                Graphics g = (Graphics)graphics.UnderlayGraphics;
                using (var pen = new Pen(SystemColors.ControlText, 2))
                    g.DrawLines(pen, new[] { new Point(box.X + 3, box.Y + 6), new Point(box.X + 5, box.Y + 9), new Point(box.X + 10, box.Y + 3) });
            }
        }
    }

    public class GridCalculatorCellElement : GridDataCellElement
    {
        public GridCalculatorCellElement(GridViewColumn column, GridRowElement row)
            : base(column, row)
        {
        }
    }

    public class RadCalculatorContentElement : LightVisualElement
    {
    }

    #endregion
}
