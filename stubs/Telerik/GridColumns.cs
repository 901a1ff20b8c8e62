// Stand-in for Telerik UI for WinForms, written for this project: grid columns, rows and cells.
//
// Base classes for the program's own grid pieces:
// - a column derives from GridViewDataColumn; override GetCellType(row) to name its cell element
//   type (constructed with (GridViewColumn, GridRowElement)) and GetDefaultEditorType() to name
//   its editor type (a BaseGridEditor with a parameterless constructor). The grid's CreateCell
//   and EditorRequired events can replace both.
// - a cell derives from GridDataCellElement: Value is the bound value, ApplyFormatString(value)
//   gives the text, PaintContent(graphics) draws it (graphics in the row's coordinates, the cell
//   at Location/Size).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Windows.Forms;
using Telerik.WinControls.Data;
using Telerik.WinControls.Paint;

namespace Telerik.WinControls.UI
{
    public enum GridViewAutoSizeColumnsMode
    {
        None,
        Fill
    }

    public enum RadDropDownStyle
    {
        DropDown,
        DropDownList
    }

    public class GridViewColumn
    {
        int width = 100;

        public string Name { get; set; }

        public string HeaderText { get; set; }

        public int Width
        {
            get => width;
            set { width = Math.Max(MinWidth, value); OwnerTemplate?.Owner?.InvalidateGridLayout(); }
        }

        public int MinWidth { get; set; } = 20;

        public bool ReadOnly { get; set; }

        public bool IsVisible { get; set; } = true;

        public ContentAlignment TextAlignment { get; set; } = ContentAlignment.MiddleLeft;

        public ContentAlignment HeaderTextAlignment { get; set; } = ContentAlignment.MiddleCenter;

        public object Tag { get; set; }

        public GridViewTemplate OwnerTemplate { get; internal set; }

        public int Index => OwnerTemplate?.Columns.IndexOf(this as GridViewDataColumn) ?? -1;

        /// <summary>The cell element type for this column in the given row.</summary>
        public virtual Type GetCellType(GridViewRowInfo row) => typeof(GridDataCellElement);

        /// <summary>The editor type for this column's cells.</summary>
        public virtual Type GetDefaultEditorType() => typeof(RadTextBoxEditor);
    }

    public class GridViewDataColumn : GridViewColumn
    {
        public GridViewDataColumn()
        {
        }

        public GridViewDataColumn(string fieldName)
            : this(fieldName, fieldName)
        {
        }

        public GridViewDataColumn(string uniqueName, string fieldName)
        {
            Name = uniqueName;
            FieldName = fieldName;
            HeaderText = uniqueName;
        }

        public string FieldName { get; set; }

        public Type DataType { get; set; }

        /// <summary>Either a composite format ("{0:N2}") or a plain one ("N2").</summary>
        public string FormatString { get; set; }

        public CultureInfo FormatInfo { get; set; }

        /// <summary>The text a cell of this column shows for the value.</summary>
        public virtual string FormatValue(object value)
        {
            if (value == null) return string.Empty;
            IFormatProvider culture = FormatInfo ?? CultureInfo.CurrentCulture;
            if (!string.IsNullOrEmpty(FormatString))
            {
                if (FormatString.Contains("{0")) return string.Format(culture, FormatString, value);
                if (value is IFormattable f) return f.ToString(FormatString, culture);
            }
            return Convert.ToString(value, culture);
        }
    }

    public class GridViewTextBoxColumn : GridViewDataColumn
    {
        public GridViewTextBoxColumn() { }
        public GridViewTextBoxColumn(string fieldName) : base(fieldName) { }
        public GridViewTextBoxColumn(string uniqueName, string fieldName) : base(uniqueName, fieldName) { }

        public int MaxLength { get; set; }
    }

    public class GridViewDecimalColumn : GridViewDataColumn
    {
        public GridViewDecimalColumn() { TextAlignment = ContentAlignment.MiddleRight; }
        public GridViewDecimalColumn(string fieldName) : base(fieldName) { TextAlignment = ContentAlignment.MiddleRight; }
        public GridViewDecimalColumn(string uniqueName, string fieldName) : base(uniqueName, fieldName) { TextAlignment = ContentAlignment.MiddleRight; }

        public int DecimalPlaces { get; set; } = 2;
        public decimal Minimum { get; set; } = decimal.MinValue;
        public decimal Maximum { get; set; } = decimal.MaxValue;
        public decimal Step { get; set; } = 1;

        public override string FormatValue(object value)
        {
            if (string.IsNullOrEmpty(FormatString) && value is IFormattable f)
                return f.ToString("N" + DecimalPlaces, FormatInfo ?? CultureInfo.CurrentCulture);
            return base.FormatValue(value);
        }
    }

    public class GridViewCheckBoxColumn : GridViewDataColumn
    {
        public GridViewCheckBoxColumn() { TextAlignment = ContentAlignment.MiddleCenter; }
        public GridViewCheckBoxColumn(string fieldName) : base(fieldName) { TextAlignment = ContentAlignment.MiddleCenter; }
        public GridViewCheckBoxColumn(string uniqueName, string fieldName) : base(uniqueName, fieldName) { TextAlignment = ContentAlignment.MiddleCenter; }

        public override Type GetCellType(GridViewRowInfo row) => typeof(GridCheckBoxCellElement);

        /// <summary>None: a click on the cell toggles the value.</summary>
        public override Type GetDefaultEditorType() => null;
    }

    /// <summary>A column whose value is picked from a list (DataSource with ValueMember/DisplayMember).</summary>
    public class GridViewComboBoxColumn : GridViewDataColumn
    {
        public GridViewComboBoxColumn() { }
        public GridViewComboBoxColumn(string fieldName) : base(fieldName) { }
        public GridViewComboBoxColumn(string uniqueName, string fieldName) : base(uniqueName, fieldName) { }

        public object DataSource { get; set; }
        public string ValueMember { get; set; }
        public string DisplayMember { get; set; }
        public RadDropDownStyle DropDownStyle { get; set; } = RadDropDownStyle.DropDownList;

        public override Type GetDefaultEditorType() => typeof(RadDropDownListEditor);

        /// <summary>The (value, text) pairs of the list.</summary>
        public IEnumerable<KeyValuePair<object, string>> GetItems()
        {
            object l = DataSource is IListSource ls ? ls.GetList() : DataSource;
            if (!(l is IEnumerable e)) yield break;
            foreach (object item in e)
            {
                object v = string.IsNullOrEmpty(ValueMember) ? item : TypeDescriptor.GetProperties(item).Find(ValueMember, true)?.GetValue(item);
                object d = string.IsNullOrEmpty(DisplayMember) ? item : TypeDescriptor.GetProperties(item).Find(DisplayMember, true)?.GetValue(item);
                yield return new KeyValuePair<object, string>(v, Convert.ToString(d, CultureInfo.CurrentCulture));
            }
        }

        public override string FormatValue(object value)
        {
            foreach (var p in GetItems())
                if (Equals(p.Key, value)) return p.Value;
            return base.FormatValue(value);
        }
    }

    public class GridViewColumnCollection : Collection<GridViewDataColumn>
    {
        readonly GridViewTemplate owner;

        internal GridViewColumnCollection(GridViewTemplate owner)
        {
            this.owner = owner;
        }

        public GridViewDataColumn this[string name] => this.FirstOrDefault(c => c.Name == name);

        public bool Contains(string name) => this[name] != null;

        public void AddRange(params GridViewDataColumn[] columns)
        {
            foreach (GridViewDataColumn c in columns) Add(c);
        }

        public GridViewDataColumn Add(string name, string headerText, string fieldName)
        {
            var c = new GridViewTextBoxColumn(name, fieldName) { HeaderText = headerText };
            Add(c);
            return c;
        }

        protected override void InsertItem(int index, GridViewDataColumn item)
        {
            item.OwnerTemplate = owner;
            base.InsertItem(index, item);
            owner.OnColumnsChanged();
        }

        protected override void RemoveItem(int index)
        {
            this[index].OwnerTemplate = null;
            base.RemoveItem(index);
            owner.OnColumnsChanged();
        }

        protected override void SetItem(int index, GridViewDataColumn item)
        {
            item.OwnerTemplate = owner;
            base.SetItem(index, item);
            owner.OnColumnsChanged();
        }

        protected override void ClearItems()
        {
            foreach (GridViewDataColumn c in this) c.OwnerTemplate = null;
            base.ClearItems();
            owner.OnColumnsChanged();
        }
    }

    /// <summary>Left for the designer code: the grid always shows a table.</summary>
    public class TableViewDefinition
    {
    }

    public class GridViewTemplate : ISupportInitialize
    {
        internal GridViewTemplate(RadGridView owner)
        {
            Owner = owner;
            Columns = new GridViewColumnCollection(this);
            Rows = new GridViewRowCollection(this);
        }

        internal RadGridView Owner { get; }

        internal BindingSourceView Source { get; } = new BindingSourceView();

        public GridViewColumnCollection Columns { get; }

        public GridViewRowCollection Rows { get; }

        public object DataSource
        {
            get => Source.DataSource;
            set
            {
                Source.DataSource = value;
                if (AutoGenerateColumns && Columns.Count == 0) GenerateColumns();
            }
        }

        public bool AllowAddNewRow { get; set; }
        public bool AllowDeleteRow { get; set; } = true;
        public bool AllowEditRow { get; set; } = true;
        public bool AllowColumnReorder { get; set; } = true;
        public bool AllowRowResize { get; set; } = true;
        public bool AutoGenerateColumns { get; set; } = true;
        public bool EnableGrouping { get; set; }
        public bool EnableSorting { get; set; }
        public bool EnableFiltering { get; set; }
        public bool ShowRowHeaderColumn { get; set; } = true;
        public bool ReadOnly { get; set; }
        public TableViewDefinition ViewDefinition { get; set; } = new TableViewDefinition();

        public GridViewAutoSizeColumnsMode AutoSizeColumnsMode
        {
            get => autoSize;
            set { autoSize = value; Owner.InvalidateGridLayout(); }
        }
        GridViewAutoSizeColumnsMode autoSize;

        void GenerateColumns()
        {
            foreach (PropertyDescriptor pd in Source.GetItemProperties())
            {
                if (!pd.IsBrowsable) continue;
                Type t = Nullable.GetUnderlyingType(pd.PropertyType) ?? pd.PropertyType;
                GridViewDataColumn c = t == typeof(bool) ? new GridViewCheckBoxColumn(pd.Name)
                    : t == typeof(double) || t == typeof(float) || t == typeof(decimal) ? new GridViewDecimalColumn(pd.Name)
                    : (GridViewDataColumn)new GridViewTextBoxColumn(pd.Name);
                c.ReadOnly = pd.IsReadOnly;
                c.DataType = pd.PropertyType;
                Columns.Add(c);
            }
        }

        internal void OnColumnsChanged() => Owner.OnColumnsChanged();

        public void BeginInit() => Owner.BeginInit();

        public void EndInit() => Owner.EndInit();
    }

    public class GridViewCellInfo
    {
        internal GridViewCellInfo(GridViewRowInfo row, GridViewDataColumn column)
        {
            RowInfo = row;
            ColumnInfo = column;
        }

        public GridViewRowInfo RowInfo { get; }

        public GridViewDataColumn ColumnInfo { get; }

        /// <summary>The bound item's property; setting it writes the property.</summary>
        public object Value
        {
            get => RowInfo.GetValue(ColumnInfo);
            set => RowInfo.SetValue(ColumnInfo, value);
        }
    }

    public class GridViewCellInfoCollection : IEnumerable<GridViewCellInfo>
    {
        readonly GridViewRowInfo row;

        internal GridViewCellInfoCollection(GridViewRowInfo row)
        {
            this.row = row;
        }

        GridViewColumnCollection Columns => row.ViewTemplate.Columns;

        public int Count => Columns.Count;

        public GridViewCellInfo this[int index] => new GridViewCellInfo(row, Columns[index]);

        public GridViewCellInfo this[string name] => Columns[name] is GridViewDataColumn c ? new GridViewCellInfo(row, c) : null;

        public GridViewCellInfo this[GridViewDataColumn column] => new GridViewCellInfo(row, column);

        public IEnumerator<GridViewCellInfo> GetEnumerator() => Columns.Select(c => new GridViewCellInfo(row, c)).GetEnumerator();

        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    public class GridViewRowInfo
    {
        internal GridViewRowInfo(GridViewTemplate template, object item)
        {
            ViewTemplate = template;
            DataBoundItem = item;
            Cells = new GridViewCellInfoCollection(this);
        }

        public GridViewTemplate ViewTemplate { get; }

        public object DataBoundItem { get; }

        public GridViewCellInfoCollection Cells { get; }

        public int Index => ViewTemplate.Rows.IndexOf(this);

        public bool IsCurrent
        {
            get => ViewTemplate.Owner.CurrentRow == this;
            set { if (value) ViewTemplate.Owner.CurrentRow = this; }
        }

        public bool IsSelected
        {
            get => IsCurrent;
            set { if (value) IsCurrent = true; }
        }

        public object Tag { get; set; }

        internal object GetValue(GridViewDataColumn column) => ViewTemplate.Source.GetValue(DataBoundItem, column.FieldName);

        internal void SetValue(GridViewDataColumn column, object value) => ViewTemplate.Owner.WriteValue(this, column, value);
    }

    public class GridViewDataRowInfo : GridViewRowInfo
    {
        internal GridViewDataRowInfo(GridViewTemplate template, object item)
            : base(template, item)
        {
        }
    }

    public class GridViewRowCollection : IEnumerable<GridViewRowInfo>
    {
        readonly GridViewTemplate owner;
        internal List<GridViewRowInfo> Items = new List<GridViewRowInfo>();

        internal GridViewRowCollection(GridViewTemplate owner)
        {
            this.owner = owner;
        }

        public int Count => Items.Count;

        public GridViewRowInfo this[int index] => Items[index];

        public int IndexOf(GridViewRowInfo row) => Items.IndexOf(row);

        public bool Contains(GridViewRowInfo row) => Items.Contains(row);

        /// <summary>Removes the row's item from the bound list.</summary>
        public void Remove(GridViewRowInfo row)
        {
            if (row != null) owner.Source.List.Remove(row.DataBoundItem);
        }

        public void RemoveAt(int index) => Remove(Items[index]);

        public IEnumerator<GridViewRowInfo> GetEnumerator() => Items.GetEnumerator();

        IEnumerator IEnumerable.GetEnumerator() => Items.GetEnumerator();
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

        public RadGridView GridControl { get; }

        public GridViewRowInfo RowInfo { get; }

        public bool IsCurrent => RowInfo.IsCurrent;

        protected override SizeF MeasureOverride(SizeF availableSize) => availableSize;

        protected override SizeF ArrangeOverride(SizeF finalSize)
        {
            foreach (RadElement child in Children)
                if (child is GridCellElement cell)
                {
                    Rectangle r = GridControl.TableElement.ColumnRect(cell.ColumnInfo);
                    cell.Measure(new SizeF(r.Width, finalSize.Height));
                    cell.Arrange(new RectangleF(r.X, 0, r.Width, finalSize.Height));
                }
            return finalSize;
        }

        protected override void PaintElement(IGraphics graphics, Rectangle rectangle)
        {
            if (GridControl.ShowRowHeaderColumn)
            {
                Rectangle h = new Rectangle(Bounds.X, Bounds.Y, GridTableElement.RowHeaderWidth, Bounds.Height);
                graphics.FillRectangle(h, SystemColors.Control);
                graphics.DrawRectangle(h, SystemColors.ControlDark);
                if (IsCurrent)
                {
                    int cx = h.X + h.Width / 2, cy = h.Y + h.Height / 2;
                    using (var b = new SolidBrush(SystemColors.ControlText))
                        ((Graphics)graphics.UnderlayGraphics).FillPolygon(b, new[] { new Point(cx - 3, cy - 5), new Point(cx + 3, cy), new Point(cx - 3, cy + 5) });
                }
            }
        }
    }

    public class GridDataRowElement : GridRowElement
    {
        internal GridDataRowElement(RadGridView grid, GridViewRowInfo row)
            : base(grid, row)
        {
        }
    }

    public class GridCellElement : LightVisualElement
    {
        public GridCellElement(GridViewColumn column, GridRowElement row)
        {
            ColumnInfo = column as GridViewDataColumn;
            RowElement = row;
            Padding = new Padding(3, 0, 3, 0);
            StretchHorizontally = true;
            StretchVertically = true;
        }

        public GridViewDataColumn ColumnInfo { get; }

        public GridRowElement RowElement { get; }

        public GridViewRowInfo RowInfo => RowElement?.RowInfo;

        public RadGridView GridControl => RowElement?.GridControl;

        /// <summary>The bound value of this cell; setting it writes it to the item.</summary>
        public virtual object Value
        {
            get => RowInfo != null && ColumnInfo != null ? RowInfo.GetValue(ColumnInfo) : null;
            set { if (RowInfo != null && ColumnInfo != null) RowInfo.SetValue(ColumnInfo, value); }
        }

        public bool IsCurrent => RowInfo != null && RowInfo.IsCurrent && GridControl.CurrentColumn == ColumnInfo;

        /// <summary>Whether this element can show the given column.</summary>
        public virtual bool IsCompatible(GridViewColumn data, object context) => true;

        /// <summary>The text shown for the value.</summary>
        protected virtual string ApplyFormatString(object value) => ColumnInfo?.FormatValue(value) ?? Convert.ToString(value);

        internal void UpdateInfo()
        {
            Text = ApplyFormatString(Value);
            TextAlignment = ColumnInfo?.TextAlignment ?? ContentAlignment.MiddleLeft;
            GridControl?.OnCellFormatting(this);
        }

        protected override SizeF MeasureContent(SizeF availableSize) => SizeF.Empty;

        protected override void PaintElement(IGraphics graphics, Rectangle rectangle)
        {
            UpdateInfo();
            Color back = !BackColor.IsEmpty && DrawFill ? BackColor
                : RowInfo != null && RowInfo.IsCurrent ? (IsCurrent ? Color.FromArgb(255, 214, 120) : Color.FromArgb(255, 236, 190))
                : SystemColors.Window;
            graphics.FillRectangle(Bounds, back);
            graphics.DrawRectangle(new Rectangle(Bounds.X - 1, Bounds.Y - 1, Bounds.Width + 1, Bounds.Height + 1), Color.FromArgb(210, 210, 210));
            PaintContent(graphics);
        }

        /// <summary>Draws the cell's text in its bounds (the graphics is in the row's coordinates).</summary>
        protected virtual void PaintContent(IGraphics graphics)
        {
            PaintText(graphics, Bounds);
        }
    }

    public class GridDataCellElement : GridCellElement
    {
        public GridDataCellElement(GridViewColumn column, GridRowElement row)
            : base(column, row)
        {
        }
    }

    /// <summary>A check box for a bool value.</summary>
    public class GridCheckBoxCellElement : GridDataCellElement
    {
        public GridCheckBoxCellElement(GridViewColumn column, GridRowElement row)
            : base(column, row)
        {
        }

        protected override string ApplyFormatString(object value) => null;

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
