// Stand-in for Telerik UI for WinForms, written for this project: RadGridView, a grid of the rows
// of a bound list. It paints a header, one GridRowElement per row with one cell element per
// column (GetCellType / CreateCell), highlights the current row, scrolls vertically, and edits:
// a click on the current cell, a double click, Return or F2 begins an edit; the editor
// (GetDefaultEditorType / EditorRequired, a BaseGridEditor) gets Initialize(grid, value) and
// BeginEdit(), its element is shown over the cell; Return (or a click elsewhere, or leaving the
// grid) ends it: EndEdit(), then the editor's Value is converted and written to the item;
// Escape cancels (EndEdit() is still called, nothing is written). A check box cell toggles on click.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using Telerik.WinControls.Data;
using Telerik.WinControls.Paint;
using Telerik.WinControls.UI.Localization;

namespace Telerik.WinControls.UI
{
    #region event args

    public class GridViewCreateCellEventArgs : EventArgs
    {
        public GridViewCreateCellEventArgs(GridRowElement row, GridViewColumn column, Type defaultCellType)
        {
            Row = row;
            Column = column;
            CellType = defaultCellType;
        }

        public GridRowElement Row { get; }
        public GridViewColumn Column { get; }
        public Type CellType { get; set; }
        public GridCellElement CellElement { get; set; }
    }

    public delegate void GridViewCreateCellEventHandler(object sender, GridViewCreateCellEventArgs e);

    public class EditorRequiredEventArgs : EventArgs
    {
        public EditorRequiredEventArgs(Type editorType)
        {
            EditorType = editorType;
        }

        public Type EditorType { get; set; }
        public IInputEditor Editor { get; set; }
    }

    public delegate void EditorRequiredEventHandler(object sender, EditorRequiredEventArgs e);

    public class GridViewCellEventArgs : EventArgs
    {
        public GridViewCellEventArgs(GridViewRowInfo row, GridViewColumn column, IInputEditor editor)
        {
            Row = row;
            Column = column;
            ActiveEditor = editor;
        }

        public GridViewRowInfo Row { get; }
        public GridViewColumn Column { get; }
        public IInputEditor ActiveEditor { get; }
        public int RowIndex => Row?.Index ?? -1;
        public int ColumnIndex => Column?.Index ?? -1;
        public object Value => Row != null && Column is GridViewDataColumn c ? Row.GetValue(c) : null;
    }

    public delegate void GridViewCellEventHandler(object sender, GridViewCellEventArgs e);

    public class GridViewCellCancelEventArgs : CancelEventArgs
    {
        public GridViewCellCancelEventArgs(GridViewRowInfo row, GridViewColumn column, IInputEditor editor)
        {
            Row = row;
            Column = column;
            ActiveEditor = editor;
        }

        public GridViewRowInfo Row { get; }
        public GridViewColumn Column { get; }
        public IInputEditor ActiveEditor { get; }
    }

    public delegate void GridViewCellCancelEventHandler(object sender, GridViewCellCancelEventArgs e);

    public class CellFormattingEventArgs : EventArgs
    {
        public CellFormattingEventArgs(GridCellElement cell)
        {
            CellElement = cell;
        }

        public GridCellElement CellElement { get; }
        public GridViewColumn Column => CellElement.ColumnInfo;
        public GridViewRowInfo Row => CellElement.RowInfo;
    }

    public delegate void CellFormattingEventHandler(object sender, CellFormattingEventArgs e);

    public class CurrentRowChangedEventArgs : EventArgs
    {
        public CurrentRowChangedEventArgs(GridViewRowInfo oldRow, GridViewRowInfo currentRow)
        {
            OldRow = oldRow;
            CurrentRow = currentRow;
        }

        public GridViewRowInfo OldRow { get; }
        public GridViewRowInfo CurrentRow { get; }
    }

    public delegate void CurrentRowChangedEventHandler(object sender, CurrentRowChangedEventArgs e);

    #endregion

    /// <summary>Header row, then the rows at RowHeight each, shifted by the scroll position.</summary>
    public class GridTableElement : LightVisualElement
    {
        internal const int RowHeaderWidth = 20;
        readonly RadGridView grid;
        readonly Dictionary<GridViewDataColumn, Rectangle> columnRects = new Dictionary<GridViewDataColumn, Rectangle>();

        internal GridTableElement(RadGridView grid)
        {
            this.grid = grid;
            DrawFill = true;
            BackColor = SystemColors.Window;
        }

        public int RowHeight { get; set; } = 24;

        public int TableHeaderHeight { get; set; } = 26;

        internal int ScrollOffset { get; set; }

        internal int ContentWidth { get; set; }

        internal Rectangle ColumnRect(GridViewDataColumn column) => columnRects.TryGetValue(column, out Rectangle r) ? r : Rectangle.Empty;

        internal IEnumerable<GridViewDataColumn> VisibleColumns => grid.Columns.Where(c => c.IsVisible);

        internal int RowsTop => TableHeaderHeight;

        protected override SizeF MeasureOverride(SizeF availableSize) => availableSize;

        protected override SizeF ArrangeOverride(SizeF finalSize)
        {
            columnRects.Clear();
            int x = grid.ShowRowHeaderColumn ? RowHeaderWidth : 0;
            var cols = VisibleColumns.ToList();
            int room = (int)finalSize.Width - x;
            int total = cols.Sum(c => c.Width);
            bool fill = grid.AutoSizeColumnsMode == GridViewAutoSizeColumnsMode.Fill && total > 0;
            int used = 0;
            for (int i = 0; i < cols.Count; i++)
            {
                int w = fill ? (i == cols.Count - 1 ? room - used : (int)((long)cols[i].Width * room / total)) : cols[i].Width;
                w = Math.Max(cols[i].MinWidth, w);
                columnRects[cols[i]] = new Rectangle(x, 0, w, RowHeight);
                x += w;
                used += w;
            }
            ContentWidth = x;
            int y = RowsTop - ScrollOffset;
            foreach (RadElement child in Children)
            {
                child.Measure(new SizeF(x, RowHeight));
                child.Arrange(new RectangleF(0, y, x, RowHeight));
                y += RowHeight;
            }
            return finalSize;
        }

        protected override void PaintOverride(IGraphics screenRadGraphics, Rectangle clipRectangle, float angle, SizeF scale, bool useRelativeTransformation)
        {
            Graphics g = (Graphics)screenRadGraphics.UnderlayGraphics;
            var state = g.Save();
            g.IntersectClip(Bounds);
            PaintElement(screenRadGraphics, clipRectangle);
            g.TranslateTransform(Bounds.X, Bounds.Y);
            g.IntersectClip(new Rectangle(0, RowsTop, Bounds.Width, Math.Max(0, Bounds.Height - RowsTop)));
            foreach (RadElement child in Children)
                if (child.Bounds.Bottom > RowsTop && child.Bounds.Top < Bounds.Height)
                    child.Paint(screenRadGraphics);
            g.Restore(state);
            PaintHeader(screenRadGraphics);
        }

        void PaintHeader(IGraphics graphics)
        {
            Rectangle b = Bounds;
            var header = new Rectangle(b.X, b.Y, b.Width, TableHeaderHeight);
            graphics.FillRectangle(header, SystemColors.Control);
            graphics.DrawLine(SystemColors.ControlDark, header.X, header.Bottom - 1, header.Right, header.Bottom - 1);
            Font bold = Font;
            foreach (GridViewDataColumn c in VisibleColumns)
            {
                Rectangle r = ColumnRect(c);
                var cell = new Rectangle(b.X + r.X, b.Y, r.Width, TableHeaderHeight);
                graphics.DrawLine(SystemColors.ControlDark, cell.Right - 1, cell.Y + 3, cell.Right - 1, cell.Bottom - 4);
                using (StringFormat f = FormatFor(c.HeaderTextAlignment))
                    graphics.DrawString(c.HeaderText ?? c.Name ?? string.Empty, Rectangle.Inflate(cell, -3, 0), bold, SystemColors.ControlText, f);
            }
            if (Children.Count == 0)
            {
                var empty = new Rectangle(b.X, b.Y + TableHeaderHeight, b.Width, RowHeight);
                using (StringFormat f = FormatFor(ContentAlignment.MiddleCenter))
                    graphics.DrawString(RadGridLocalizationProvider.CurrentProvider.GetLocalizedString(RadGridLocalizationProvider.NoDataText), empty, Font, SystemColors.GrayText, f);
            }
        }
    }

    public class RadGridView : RadControl
    {
        GridTableElement table;
        readonly VScrollBar scroll = new VScrollBar { Visible = false };
        readonly ElementHostControl editorHost = new ElementHostControl { Bounds = Hidden, TabStop = false };
        // Mono paints a child shown late only on demand, so the editor host stays visible and is moved out of sight.
        static readonly Rectangle Hidden = new Rectangle(-200, -200, 10, 10);
        readonly Dictionary<GridViewRowInfo, GridRowElement> rowElements = new Dictionary<GridViewRowInfo, GridRowElement>();
        readonly Dictionary<Type, BaseGridEditor> editors = new Dictionary<Type, BaseGridEditor>();
        GridViewRowInfo currentRow;
        GridViewDataColumn currentColumn;
        GridViewRowInfo editRow;
        GridViewDataColumn editColumn;
        bool ending;

        public RadGridView()
        {
            MasterTemplate = new GridViewTemplate(this);
            MasterTemplate.Source.ListChanged += (s, e) => SyncRows();
            BackColor = SystemColors.Window;
            scroll.Dock = DockStyle.Right;
            scroll.ValueChanged += (s, e) => { table.ScrollOffset = scroll.Value; DoElementLayout(); };
            Controls.Add(scroll);
            Controls.Add(editorHost);
            editorHost.UnhandledKeyDown += (s, e) => ActiveEditor?.OnKeyDown(e);
        }

        protected override void CreateChildItems(RadElement parent)
        {
            table = new GridTableElement(this);
            parent.Children.Add(table);
        }

        public GridViewTemplate MasterTemplate { get; }

        public GridTableElement TableElement => table;

        protected override Size DefaultSize => new Size(240, 150);

        public GridViewColumnCollection Columns => MasterTemplate.Columns;

        public GridViewRowCollection Rows => MasterTemplate.Rows;

        public object DataSource
        {
            get => MasterTemplate.DataSource;
            set => MasterTemplate.DataSource = value;
        }

        public bool AllowAddNewRow { get => MasterTemplate.AllowAddNewRow; set => MasterTemplate.AllowAddNewRow = value; }
        public bool AllowDeleteRow { get => MasterTemplate.AllowDeleteRow; set => MasterTemplate.AllowDeleteRow = value; }
        public bool AllowEditRow { get => MasterTemplate.AllowEditRow; set => MasterTemplate.AllowEditRow = value; }
        public bool AutoGenerateColumns { get => MasterTemplate.AutoGenerateColumns; set => MasterTemplate.AutoGenerateColumns = value; }
        public bool EnableGrouping { get => MasterTemplate.EnableGrouping; set => MasterTemplate.EnableGrouping = value; }
        public bool EnableSorting { get => MasterTemplate.EnableSorting; set => MasterTemplate.EnableSorting = value; }
        public bool EnableFiltering { get => MasterTemplate.EnableFiltering; set => MasterTemplate.EnableFiltering = value; }
        public bool ShowGroupPanel { get; set; }
        public bool ReadOnly { get => MasterTemplate.ReadOnly; set => MasterTemplate.ReadOnly = value; }
        public bool ShowRowHeaderColumn { get => MasterTemplate.ShowRowHeaderColumn; set { MasterTemplate.ShowRowHeaderColumn = value; InvalidateGridLayout(); } }
        public GridViewAutoSizeColumnsMode AutoSizeColumnsMode { get => MasterTemplate.AutoSizeColumnsMode; set => MasterTemplate.AutoSizeColumnsMode = value; }

        public event GridViewCreateCellEventHandler CreateCell;
        public event EditorRequiredEventHandler EditorRequired;
        public event GridViewCellCancelEventHandler CellBeginEdit;
        public event GridViewCellEventHandler CellEndEdit;
        public event GridViewCellEventHandler CellValueChanged;
        public event GridViewCellEventHandler CellClick;
        public event GridViewCellEventHandler CellDoubleClick;
        public event CellFormattingEventHandler CellFormatting;
        public event CurrentRowChangedEventHandler CurrentRowChanged;
        public event EventHandler SelectionChanged;
        public event ValueChangingEventHandler ValueChanging;

        #region rows

        internal void InvalidateGridLayout()
        {
            if (table != null) RequestLayout();
        }

        internal void OnColumnsChanged()
        {
            foreach (GridRowElement r in rowElements.Values) r.Dispose();
            rowElements.Clear();
            table?.Children.Clear();
            SyncRows();
        }

        void SyncRows()
        {
            if (table == null) return;
            if (IsInEditMode && !ending && !MasterTemplate.Source.List.Contains(editRow.DataBoundItem)) CancelEdit();
            BindingSourceView source = MasterTemplate.Source;
            var old = Rows.Items.ToDictionary(r => r.DataBoundItem ?? r, r => r);
            var rows = new List<GridViewRowInfo>();
            foreach (object item in source.List)
                rows.Add(item != null && old.TryGetValue(item, out GridViewRowInfo r) && !rows.Contains(r) ? r : new GridViewDataRowInfo(MasterTemplate, item));
            int currentIndex = currentRow == null ? 0 : Rows.IndexOf(currentRow);
            Rows.Items = rows;

            foreach (GridViewRowInfo gone in rowElements.Keys.Where(r => !rows.Contains(r)).ToList())
            {
                rowElements[gone].Dispose();
                rowElements.Remove(gone);
            }
            table.Children.Clear();
            foreach (GridViewRowInfo row in rows)
            {
                if (!rowElements.TryGetValue(row, out GridRowElement element))
                    rowElements[row] = element = CreateRowElement(row);
                table.Children.Add(element);
            }

            if (currentRow == null || !rows.Contains(currentRow))
                SetCurrent(rows.Count == 0 ? null : rows[Math.Max(0, Math.Min(rows.Count - 1, currentIndex))], currentColumn ?? Columns.FirstOrDefault(c => c.IsVisible));
            UpdateScroll();
            RequestLayout();
        }

        GridRowElement CreateRowElement(GridViewRowInfo row)
        {
            var element = new GridDataRowElement(this, row);
            foreach (GridViewDataColumn column in Columns)
            {
                var e = new GridViewCreateCellEventArgs(element, column, column.GetCellType(row));
                CreateCell?.Invoke(this, e);
                GridCellElement cell = e.CellElement;
                if (cell == null || !cell.IsCompatible(column, row))
                    cell = (GridCellElement)Activator.CreateInstance(e.CellType ?? typeof(GridDataCellElement), column, element);
                element.Children.Add(cell);
            }
            return element;
        }

        internal GridRowElement GetRowElement(GridViewRowInfo row) => row != null && rowElements.TryGetValue(row, out GridRowElement e) ? e : null;

        void UpdateScroll()
        {
            int content = Rows.Count * table.RowHeight;
            int room = Math.Max(0, ClientSize.Height - table.RowsTop);
            bool need = content > room && room > 0;
            scroll.Visible = need;
            if (need)
            {
                scroll.Minimum = 0;
                scroll.LargeChange = Math.Max(1, room);
                scroll.SmallChange = table.RowHeight;
                scroll.Maximum = content;
                if (scroll.Value > content - room) scroll.Value = Math.Max(0, content - room);
            }
            else
            {
                scroll.Value = 0;
                table.ScrollOffset = 0;
            }
        }

        protected override void OnSizeChanged(EventArgs e)
        {
            base.OnSizeChanged(e);
            if (table != null) UpdateScroll();
        }

        protected override Size ElementAreaSize
        {
            get
            {
                Size s = ClientSize;
                if (scroll.Visible) s.Width -= scroll.Width;
                return s;
            }
        }

        protected override void OnLayout(LayoutEventArgs levent)
        {
            base.OnLayout(levent);
            if (IsInEditMode) PlaceEditor();
        }

        #endregion

        #region current cell

        public GridViewRowInfo CurrentRow
        {
            get => currentRow;
            set => SetCurrent(value, currentColumn);
        }

        public GridViewDataColumn CurrentColumn
        {
            get => currentColumn;
            set => SetCurrent(currentRow, value);
        }

        public GridViewCellInfo CurrentCell => currentRow != null && currentColumn != null ? currentRow.Cells[currentColumn] : null;

        public IList<GridViewRowInfo> SelectedRows => currentRow == null ? new GridViewRowInfo[0] : new[] { currentRow };

        void SetCurrent(GridViewRowInfo row, GridViewDataColumn column)
        {
            if (row == currentRow && column == currentColumn) return;
            if (IsInEditMode) EndEdit();
            GridViewRowInfo old = currentRow;
            currentRow = row;
            currentColumn = column;
            if (old != row)
            {
                CurrentRowChanged?.Invoke(this, new CurrentRowChangedEventArgs(old, row));
                SelectionChanged?.Invoke(this, EventArgs.Empty);
                EnsureVisible(row);
            }
            Invalidate();
        }

        internal void MoveCurrentRow(int delta)
        {
            int r = (currentRow?.Index ?? -1) + delta;
            if (r >= 0 && r < Rows.Count) SetCurrent(Rows[r], currentColumn);
        }

        void EnsureVisible(GridViewRowInfo row)
        {
            if (row == null || !scroll.Visible) return;
            int top = row.Index * table.RowHeight;
            int room = ClientSize.Height - table.RowsTop;
            if (top < scroll.Value) scroll.Value = top;
            else if (top + table.RowHeight > scroll.Value + room) scroll.Value = Math.Min(scroll.Maximum, top + table.RowHeight - room);
        }

        GridCellElement CellAt(Point p)
        {
            RadElement hit = table.HitTest(p);
            while (hit != null && !(hit is GridCellElement)) hit = hit.Parent;
            if (hit != null && p.Y < table.RowsTop) return null;
            return (GridCellElement)hit;
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            if (CanFocus) Focus();
            GridCellElement cell = CellAt(e.Location);
            if (IsInEditMode) EndEdit();
            if (cell == null || e.Button != MouseButtons.Left) return;
            bool wasCurrent = cell.IsCurrent;
            SetCurrent(cell.RowInfo, cell.ColumnInfo);
            CellClick?.Invoke(this, new GridViewCellEventArgs(cell.RowInfo, cell.ColumnInfo, null));
            if (cell is GridCheckBoxCellElement && CanEdit(cell.ColumnInfo))
            {
                bool v = cell.Value is bool b && b;
                WriteValue(cell.RowInfo, cell.ColumnInfo, !v);
            }
            else if (wasCurrent && e.Clicks == 1)
                BeginEdit();
        }

        protected override void OnMouseDoubleClick(MouseEventArgs e)
        {
            base.OnMouseDoubleClick(e);
            GridCellElement cell = CellAt(e.Location);
            if (cell == null) return;
            CellDoubleClick?.Invoke(this, new GridViewCellEventArgs(cell.RowInfo, cell.ColumnInfo, null));
            if (!IsInEditMode && !(cell is GridCheckBoxCellElement)) BeginEdit();
        }

        protected override void OnMouseWheel(MouseEventArgs e)
        {
            base.OnMouseWheel(e);
            if (!scroll.Visible) return;
            int v = scroll.Value - Math.Sign(e.Delta) * table.RowHeight * 3;
            scroll.Value = Math.Max(0, Math.Min(scroll.Maximum - scroll.LargeChange + 1, v));
        }

        protected override void OnKeyDown(KeyEventArgs e)
        {
            base.OnKeyDown(e);
            if (e.Handled || IsInEditMode) return;
            var cols = Columns.Where(c => c.IsVisible).ToList();
            int r = currentRow?.Index ?? -1, c = currentColumn == null ? -1 : cols.IndexOf(currentColumn);
            switch (e.KeyCode)
            {
                case Keys.Up: MoveCurrentRow(-1); break;
                case Keys.Down: MoveCurrentRow(1); break;
                case Keys.Left: if (c > 0) SetCurrent(currentRow, cols[c - 1]); break;
                case Keys.Right: if (c < cols.Count - 1) SetCurrent(currentRow, cols[c + 1]); break;
                case Keys.F2:
                case Keys.Return:
                    BeginEdit();
                    break;
                case Keys.Space:
                    if (currentColumn is GridViewCheckBoxColumn && currentRow != null && CanEdit(currentColumn))
                        WriteValue(currentRow, currentColumn, !(currentRow.GetValue(currentColumn) is bool b && b));
                    break;
                default:
                    return;
            }
            e.Handled = true;
        }

        protected override void OnLeave(EventArgs e)
        {
            base.OnLeave(e);
            if (IsInEditMode && !(ActiveEditor.EditorElement is PopupEditorBaseElement p && p.IsPopupOpen)) EndEdit();
        }

        #endregion

        #region editing

        public bool IsInEditMode => ActiveEditor != null;

        public BaseGridEditor ActiveEditor { get; private set; }

        bool CanEdit(GridViewDataColumn column) => column != null && !column.ReadOnly && !ReadOnly && AllowEditRow;

        public bool BeginEdit()
        {
            if (IsInEditMode) return true;
            GridViewRowInfo row = currentRow;
            GridViewDataColumn column = currentColumn;
            if (row == null || !CanEdit(column)) return false;
            var cancel = new GridViewCellCancelEventArgs(row, column, null);
            CellBeginEdit?.Invoke(this, cancel);
            if (cancel.Cancel) return false;

            var required = new EditorRequiredEventArgs(column.GetDefaultEditorType());
            EditorRequired?.Invoke(this, required);
            BaseGridEditor editor = required.Editor as BaseGridEditor;
            if (editor == null && required.EditorType != null)
            {
                if (!editors.TryGetValue(required.EditorType, out editor))
                    editors[required.EditorType] = editor = (BaseGridEditor)Activator.CreateInstance(required.EditorType);
            }
            if (editor == null) return false;

            editRow = row;
            editColumn = column;
            ActiveEditor = editor;
            editor.Initialize(this, row.GetValue(column));
            editor.ValueChanging += Editor_ValueChanging;
            RadElement element = editor.EditorElement;
            if (!editorHost.RootElement.Children.Contains(element))
            {
                editorHost.RootElement.Children.Clear();
                editorHost.RootElement.Children.Add(element);
            }
            PlaceEditor();
            editorHost.BringToFront();
            editorHost.DoElementLayout();
            editor.BeginEdit();
            if (!editorHost.ContainsFocus) FocusEditor(element);
            return true;
        }

        void FocusEditor(RadElement element)
        {
            foreach (RadElement e in Flatten(element))
                if (e is RadTextBoxItem t) { t.Focus(true); return; }
                else if (e is RadDropDownListEditorElement d) { d.HostedControl.Focus(); return; }
            if (!editorHost.Focused) editorHost.FocusElement(element);
        }

        static IEnumerable<RadElement> Flatten(RadElement e)
        {
            yield return e;
            foreach (RadElement c in e.Children)
                foreach (RadElement d in Flatten(c)) yield return d;
        }

        void PlaceEditor()
        {
            GridRowElement row = GetRowElement(editRow);
            if (row == null) return;
            DoElementLayout();
            Rectangle c = table.ColumnRect(editColumn);
            Rectangle r = row.ControlBoundingRectangle;
            editorHost.Bounds = new Rectangle(r.X + c.X, r.Y, c.Width, r.Height);
        }

        void Editor_ValueChanging(object sender, ValueChangingEventArgs e) => ValueChanging?.Invoke(this, e);

        /// <summary>Ends the edit and writes the editor's value to the item.</summary>
        public bool EndEdit() => Finish(true);

        /// <summary>Ends the edit without writing.</summary>
        public bool CancelEdit() => Finish(false);

        bool Finish(bool commit)
        {
            if (!IsInEditMode || ending) return false;
            ending = true;
            BaseGridEditor editor = ActiveEditor;
            try
            {
                editor.EndEdit();
                object value = editor.Value;
                editor.ValueChanging -= Editor_ValueChanging;
                ActiveEditor = null;
                editorHost.Bounds = Hidden;
                editorHost.RootElement.Children.Clear();
                if (CanFocus) Focus();
                if (commit && Rows.Contains(editRow))
                    WriteValue(editRow, editColumn, value);
                CellEndEdit?.Invoke(this, new GridViewCellEventArgs(editRow, editColumn, editor));
            }
            finally
            {
                ending = false;
                Invalidate();
            }
            return true;
        }

        /// <summary>Writes a cell value to the bound item and tells CellValueChanged.</summary>
        internal void WriteValue(GridViewRowInfo row, GridViewDataColumn column, object value)
        {
            if (row == null || column == null) return;
            if (!MasterTemplate.Source.SetValue(row.DataBoundItem, column.FieldName, value)) return;
            CellValueChanged?.Invoke(this, new GridViewCellEventArgs(row, column, null));
            Invalidate();
        }

        internal void OnCellFormatting(GridCellElement cell) => CellFormatting?.Invoke(this, new CellFormattingEventArgs(cell));

        #endregion

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                foreach (BaseGridEditor e in editors.Values) e.EditorElement.Dispose();
                foreach (GridRowElement r in rowElements.Values) r.Dispose();
            }
            base.Dispose(disposing);
        }
    }
}
