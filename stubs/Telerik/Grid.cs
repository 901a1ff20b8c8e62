// Stand-in for Telerik UI for WinForms, written for this project: RadGridView, a grid of the rows
// of a bound list. It paints a header, one GridRowElement per row with one cell element per
// column (GetCellType), highlights the current row, scrolls vertically, and edits: a click on
// the current cell, a double click, Return or F2 begins an edit; the editor
// (GetDefaultEditorType, a BaseGridEditor) gets Initialize(grid, value) and
// BeginEdit(), its element is shown over the cell; Return (or a click elsewhere, or leaving the
// grid) ends it: EndEdit(), then the editor's Value is converted and written to the item;
// Escape cancels (EndEdit() is still called, nothing is written). A check box cell toggles on click.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Windows.Forms;
using Telerik.WinControls.Data;
using Telerik.WinControls.Paint;

namespace Telerik.WinControls.UI
{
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

        internal const int RowHeight = 24, TableHeaderHeight = 26;

        internal int ScrollOffset { get; set; }

        internal Rectangle ColumnRect(GridViewDataColumn column) => columnRects.TryGetValue(column, out Rectangle r) ? r : Rectangle.Empty;

        internal int RowsTop => TableHeaderHeight;

        protected override SizeF MeasureOverride(SizeF availableSize) => availableSize;

        protected override SizeF ArrangeOverride(SizeF finalSize)
        {
            columnRects.Clear();
            int x = RowHeaderWidth;
            var cols = grid.Columns.ToList();
            int room = (int)finalSize.Width - x;
            int total = cols.Sum(c => c.Width);
            bool fill = grid.AutoSizeColumnsMode == GridViewAutoSizeColumnsMode.Fill && total > 0;
            int used = 0;
            for (int i = 0; i < cols.Count; i++)
            {
                int w = fill ? (i == cols.Count - 1 ? room - used : (int)((long)cols[i].Width * room / total)) : cols[i].Width;
                w = Math.Max(GridViewColumn.MinWidth, w);
                columnRects[cols[i]] = new Rectangle(x, 0, w, RowHeight);
                x += w;
                used += w;
            }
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
            foreach (GridViewDataColumn c in grid.Columns)
            {
                Rectangle r = ColumnRect(c);
                var cell = new Rectangle(b.X + r.X, b.Y, r.Width, TableHeaderHeight);
                graphics.DrawLine(SystemColors.ControlDark, cell.Right - 1, cell.Y + 3, cell.Right - 1, cell.Bottom - 4);
                using (StringFormat f = FormatFor(ContentAlignment.MiddleCenter))
                    graphics.DrawString(c.HeaderText ?? c.Name ?? string.Empty, Rectangle.Inflate(cell, -3, 0), Font, SystemColors.ControlText, f);
            }
            if (Children.Count == 0)
            {
                var empty = new Rectangle(b.X, b.Y + TableHeaderHeight, b.Width, RowHeight);
                // The empty-grid text is fixed here, in German or English only. Telerik's
                // RadGridView takes this text from its localization provider
                // (RadGridLocalizationProvider).
                using (StringFormat f = FormatFor(ContentAlignment.MiddleCenter))
                    graphics.DrawString(CultureInfo.CurrentUICulture.TwoLetterISOLanguageName == "de" ? "Keine Daten vorhanden" : "No data to display", empty, Font, SystemColors.GrayText, f);
            }
        }
    }

    public class RadGridView : RadControl
    {
        // Mono paints a child shown late only on demand, so the editor host stays visible and is moved out of sight.
        static readonly Rectangle Hidden = new Rectangle(-200, -200, 10, 10);
        GridTableElement table;
        /// <summary>
        /// Only a vertical WinForms scroll bar exists here, so columns wider than the grid are
        /// clipped. Telerik's RadGridView instead scrolls horizontally with its own scroll bar
        /// elements when the columns don't fit.
        /// </summary>
        readonly VScrollBar scroll = new VScrollBar { Visible = false };
        readonly ElementHostControl editorHost = new ElementHostControl { Bounds = Hidden, TabStop = false };
        readonly Dictionary<GridViewRowInfo, GridRowElement> rowElements = new Dictionary<GridViewRowInfo, GridRowElement>();
        readonly Dictionary<Type, BaseGridEditor> editors = new Dictionary<Type, BaseGridEditor>();
        GridViewRowInfo currentRow;
        GridViewDataColumn currentColumn;
        GridViewRowInfo editRow;
        GridViewDataColumn editColumn;
        bool ending;
        GridViewAutoSizeColumnsMode autoSize;

        public RadGridView()
        {
            Columns = new GridViewColumnCollection(this);
            Source.ListChanged += (s, e) => SyncRows();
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

        protected override Size DefaultSize => new Size(240, 150);

        internal BindingSourceView Source { get; } = new BindingSourceView();

        public GridTableElement TableElement => table;

        public GridViewColumnCollection Columns { get; }

        public GridViewRowCollection Rows { get; } = new GridViewRowCollection();

        /// <summary>The list whose items are the rows.</summary>
        public object DataSource
        {
            get => Source.DataSource;
            set => Source.DataSource = value;
        }

        /// <summary>The stand-in generates no columns; the program adds its own.</summary>
        public bool AutoGenerateColumns { get; set; }

        /// <summary>The grid has no line for adding rows; rows come from the bound list.</summary>
        public bool AllowAddNewRow { get; set; }

        public GridViewAutoSizeColumnsMode AutoSizeColumnsMode
        {
            get => autoSize;
            set { autoSize = value; RequestLayout(); }
        }

        #region rows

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
            if (IsInEditMode && !ending && !Source.List.Contains(editRow.DataBoundItem)) CancelEdit();
            var old = Rows.Items.Where(r => r.DataBoundItem != null).GroupBy(r => r.DataBoundItem).ToDictionary(g => g.Key, g => g.First());
            var rows = new List<GridViewRowInfo>();
            foreach (object item in Source.List)
                rows.Add(item != null && old.TryGetValue(item, out GridViewRowInfo r) && !rows.Contains(r) ? r : new GridViewRowInfo(this, item));
            int currentIndex = currentRow == null ? 0 : Rows.IndexOf(currentRow);
            Rows.Items = rows;

            foreach (GridViewRowInfo gone in rowElements.Keys.Where(r => !rows.Contains(r)).ToList())
            {
                rowElements[gone].Dispose();
                rowElements.Remove(gone);
            }
            table.Children.Clear();
            // Every bound item gets a row element, kept in rowElements, even when it is scrolled
            // out of view. Telerik's RadGridView virtualizes rows and creates elements only for
            // the visible ones.
            foreach (GridViewRowInfo row in rows)
            {
                if (!rowElements.TryGetValue(row, out GridRowElement element))
                    rowElements[row] = element = CreateRowElement(row);
                table.Children.Add(element);
            }

            if (currentRow == null || !rows.Contains(currentRow))
                SetCurrent(rows.Count == 0 ? null : rows[Math.Max(0, Math.Min(rows.Count - 1, currentIndex))], currentColumn ?? Columns.FirstOrDefault());
            UpdateScroll();
            RequestLayout();
        }

        GridRowElement CreateRowElement(GridViewRowInfo row)
        {
            var element = new GridRowElement(this, row);
            foreach (GridViewDataColumn column in Columns)
            {
                var cell = (GridDataCellElement)Activator.CreateInstance(column.GetCellType(row), column, element);
                if (!cell.IsCompatible(column, row))
                    cell = new GridDataCellElement(column, element);
                element.Children.Add(cell);
            }
            return element;
        }

        GridRowElement GetRowElement(GridViewRowInfo row) => row != null && rowElements.TryGetValue(row, out GridRowElement e) ? e : null;

        void UpdateScroll()
        {
            int content = Rows.Count * GridTableElement.RowHeight;
            int room = Math.Max(0, ClientSize.Height - table.RowsTop);
            bool need = content > room && room > 0;
            scroll.Visible = need;
            if (need)
            {
                scroll.Minimum = 0;
                scroll.LargeChange = Math.Max(1, room);
                scroll.SmallChange = GridTableElement.RowHeight;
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

        /// <summary>
        /// No CurrentRowChanging, CurrentRowChanged or CurrentCellChanged event is raised here,
        /// unlike in Telerik's RadGridView, so no handler can veto or observe a change of the
        /// current cell.
        /// </summary>
        void SetCurrent(GridViewRowInfo row, GridViewDataColumn column)
        {
            if (row == currentRow && column == currentColumn) return;
            if (IsInEditMode) EndEdit();
            bool rowChanged = row != currentRow;
            currentRow = row;
            currentColumn = column;
            if (rowChanged) EnsureVisible(row);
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
            int top = row.Index * GridTableElement.RowHeight;
            int room = ClientSize.Height - table.RowsTop;
            if (top < scroll.Value) scroll.Value = top;
            else if (top + GridTableElement.RowHeight > scroll.Value + room) scroll.Value = Math.Min(scroll.Maximum, top + GridTableElement.RowHeight - room);
        }

        GridDataCellElement CellAt(Point p)
        {
            if (p.Y < table.RowsTop) return null;
            RadElement hit = table.HitTest(p);
            while (hit != null && !(hit is GridDataCellElement)) hit = hit.Parent;
            return (GridDataCellElement)hit;
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            if (CanFocus) Focus();
            GridDataCellElement cell = CellAt(e.Location);
            if (IsInEditMode) EndEdit();
            if (cell == null || e.Button != MouseButtons.Left) return;
            bool wasCurrent = cell.IsCurrent;
            SetCurrent(cell.RowInfo, cell.ColumnInfo);
            if (cell is GridCheckBoxCellElement)
                WriteValue(cell.RowInfo, cell.ColumnInfo, !(cell.Value is bool b && b));
            else if (wasCurrent && e.Clicks == 1)
                BeginEdit();
        }

        protected override void OnMouseDoubleClick(MouseEventArgs e)
        {
            base.OnMouseDoubleClick(e);
            GridDataCellElement cell = CellAt(e.Location);
            if (cell != null && !IsInEditMode && !(cell is GridCheckBoxCellElement)) BeginEdit();
        }

        protected override void OnMouseWheel(MouseEventArgs e)
        {
            base.OnMouseWheel(e);
            if (!scroll.Visible) return;
            int v = scroll.Value - Math.Sign(e.Delta) * GridTableElement.RowHeight * 3;
            scroll.Value = Math.Max(0, Math.Min(scroll.Maximum - scroll.LargeChange + 1, v));
        }

        protected override void OnKeyDown(KeyEventArgs e)
        {
            base.OnKeyDown(e);
            if (e.Handled || IsInEditMode) return;
            int c = currentColumn == null ? -1 : Columns.IndexOf(currentColumn);
            switch (e.KeyCode)
            {
                case Keys.Up: MoveCurrentRow(-1); break;
                case Keys.Down: MoveCurrentRow(1); break;
                case Keys.Left: if (c > 0) SetCurrent(currentRow, Columns[c - 1]); break;
                case Keys.Right: if (c < Columns.Count - 1) SetCurrent(currentRow, Columns[c + 1]); break;
                case Keys.F2:
                case Keys.Return:
                    BeginEdit();
                    break;
                case Keys.Space:
                    if (currentColumn is GridViewCheckBoxColumn && currentRow != null)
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

        internal bool IsInEditMode => ActiveEditor != null;

        public BaseGridEditor ActiveEditor { get; private set; }

        /// <summary>
        /// No CellBeginEdit event is raised here, so handlers can't cancel an edit as they can in
        /// Telerik's RadGridView. There is also no read-only check: any column whose editor type is
        /// not null can be edited.
        /// </summary>
        public bool BeginEdit()
        {
            if (IsInEditMode) return true;
            GridViewRowInfo row = currentRow;
            GridViewDataColumn column = currentColumn;
            Type type = column?.GetDefaultEditorType();
            if (row == null || type == null) return false;
            if (!editors.TryGetValue(type, out BaseGridEditor editor))
                editors[type] = editor = (BaseGridEditor)Activator.CreateInstance(type);

            editRow = row;
            editColumn = column;
            ActiveEditor = editor;
            editor.Initialize(this, row.GetValue(column));
            RadElement element = editor.EditorElement;
            if (!editorHost.RootElement.Children.Contains(element))
            {
                editorHost.RootElement.Children.Clear();
                editorHost.RootElement.Children.Add(element);
            }
            DoElementLayout();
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
            Rectangle c = table.ColumnRect(editColumn);
            Rectangle r = row.ControlBoundingRectangle;
            editorHost.Bounds = new Rectangle(r.X + c.X, r.Y, c.Width, r.Height);
        }

        /// <summary>Ends the edit and writes the editor's value to the item.</summary>
        public bool EndEdit() => Finish(true);

        /// <summary>Ends the edit without writing.</summary>
        internal bool CancelEdit() => Finish(false);

        /// <summary>
        /// CancelEdit is internal here, though Telerik's RadGridView offers a public CancelEdit.
        /// Neither path raises CellEndEdit, CellValidating or CellValidated as the real grid does.
        /// </summary>
        bool Finish(bool commit)
        {
            if (!IsInEditMode || ending) return false;
            ending = true;
            BaseGridEditor editor = ActiveEditor;
            try
            {
                editor.EndEdit();
                object value = editor.Value;
                ActiveEditor = null;
                editorHost.Bounds = Hidden;
                editorHost.RootElement.Children.Clear();
                if (CanFocus) Focus();
                if (commit && Rows.Contains(editRow))
                    WriteValue(editRow, editColumn, value);
            }
            finally
            {
                ending = false;
                Invalidate();
            }
            return true;
        }

        /// <summary>Writes a cell value to the bound item.</summary>
        internal void WriteValue(GridViewRowInfo row, GridViewDataColumn column, object value)
        {
            // No CellValueChanged event follows the write, unlike in Telerik's RadGridView. A
            // change only shows through the invalidation and whatever the bound list itself
            // reports.
            if (row != null && column != null && Source.SetValue(row.DataBoundItem, column.FieldName, value))
                Invalidate();
        }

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
