/*
 * Turns a DataGridView into a grouped list that can collapse its groups. Two hidden columns carry
 * each row's group level as an int and its collapsed state as a bool. A row counts as a group
 * title when its title-column value is neither null nor DBNull. Such rows are painted across all
 * visible columns with a gradient and their text, and those with a positive level also get a plus
 * or minus icon in the row header. Clicking the icon toggles the group, which hides or shows the
 * following deeper-level rows and keeps nested collapsed groups closed. GroupTitleColumn must be
 * set before InitializeGroups, which creates the hidden columns.
 */
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using Evdavik.BaseCtrl;
using System.Drawing.Text;

namespace Evdavik.TGV {
    public class TreeGridView : DataGridView {

        #region Properties

        /// <summary>
        /// Name of the hidden int column. Null, DBNull or 0 mean the row belongs to no group level.
        /// </summary>
        public string GroupLevelColumn {
            get { return m_GroupLevelColumn; }
            protected set { m_GroupLevelColumn = value; }
        }

        /// <summary>
        /// Name of the hidden bool column. Null and DBNull read as expanded.
        /// </summary>
        public string GroupCollapsedColumn {
            get { return m_GroupCollapsedColumn; }
            protected set { m_GroupCollapsedColumn = value; }
        }

        private string m_GroupLevelColumn = "_GroupLevel_";
        private string m_GroupCollapsedColumn = "_GroupCollapsed_";
        #endregion

        private System.ComponentModel.IContainer components = null;

        public TreeGridView() {
            InitializeComponent();
            // By default, title rows are painted across every visible column.
            m_GroupTitleSpan = true;
        }
        private string m_GroupTitleColumn;
        private bool m_GroupTitleSpan;
        private bool m_AllowCollapseGroups;

        public string GroupTitleColumn {
            get { return m_GroupTitleColumn; }
            set { m_GroupTitleColumn = value; }
        }

        public bool GroupTitleSpan {
            get { return m_GroupTitleSpan; }
            set { m_GroupTitleSpan = value; }
        }

        /// <summary>
        /// Create Columns for Tree Logic.
        /// </summary>
        public void InitializeGroups(bool FindLevelFromGroupTitles) {
            // The columns are added only once, detected by the level column's name. Their
            // DataPropertyName equals their name, so a bound source with matching fields fills
            // them. With FindLevelFromGroupTitles, each row whose title is a non-empty string gets
            // level 1; a title that is not a string is skipped, because "as string" yields null
            // for it.
            if(!Columns.Contains(m_GroupLevelColumn)) {
                Columns.Add(new DataGridViewTextBoxColumn() { Name = m_GroupLevelColumn, HeaderText = m_GroupLevelColumn, DataPropertyName = m_GroupLevelColumn, ValueType = typeof(int), Visible = false, SortMode = DataGridViewColumnSortMode.NotSortable });
                Columns.Add(new DataGridViewTextBoxColumn() { Name = m_GroupCollapsedColumn, HeaderText = m_GroupCollapsedColumn, DataPropertyName = m_GroupCollapsedColumn, ValueType = typeof(bool), Visible = false, SortMode = DataGridViewColumnSortMode.NotSortable });
                if(!string.IsNullOrEmpty(m_GroupTitleColumn)) Columns[m_GroupTitleColumn].Visible = false;
            }
            if(FindLevelFromGroupTitles && !string.IsNullOrEmpty(m_GroupTitleColumn)) {
                foreach(DataGridViewRow row in Rows)
                    if(!string.IsNullOrEmpty(row.Cells[m_GroupTitleColumn].Value as string))
                        row.Cells[m_GroupLevelColumn].Value = 1;
            }
        }

        public bool AllowCollapseGroups {
            get { return m_AllowCollapseGroups; }
            set { m_AllowCollapseGroups = value; }
        }

        protected override void OnRowHeightChanged(DataGridViewRowEventArgs e) {
            base.OnRowHeightChanged(e);
        }

        /// <summary>
        /// Unlike InitializeGroups, an empty string still counts as a title here, since only null
        /// and DBNull are excluded.
        /// </summary>
        protected bool IsGroupTitleRow(DataGridViewRow row) {
            if (string.IsNullOrEmpty(m_GroupTitleColumn))
                return false;
            return row.Cells[m_GroupTitleColumn].Value != null && !DBNull.Value.Equals(row.Cells[m_GroupTitleColumn].Value);
        }

        /// <summary>
        /// Reads the title through SharedRow. Both ref arguments are left unchanged when the row is
        /// not a title row.
        /// </summary>
        public bool IsGroupHeader(int index, ref int level, ref string label) {
            if (IsGroupTitleRow(index)) {
                level = RowGroupLevel(index);
                label = (string)Rows.SharedRow(index).Cells[m_GroupTitleColumn].FormattedValue;
                return true;
            }
            else return false;
        }

        protected bool IsGroupTitleRow(int index) {
            return IsGroupTitleRow(Rows[index]);
        }

        /// <summary>
        /// Walks the rows after grouprow while their level is deeper, setting Visible. A nested
        /// collapsible row recurses, and its rows are shown only if this group is shown and the
        /// nested group is not collapsed. It returns the group's last row index, and the loop
        /// resumes after it. With levels [1,2,2,1], a call for row 0 changes rows 1 and 2, then
        /// stops at row 3 and returns 2.
        /// </summary>
        protected int ShowGroupLines(int grouprow, bool bShow) {
            int level = RowGroupLevel(grouprow), rowlevel;
            Debug.Assert(level > 0);
            for(int i = grouprow + 1;i < Rows.Count;i++) {
                rowlevel = RowGroupLevel(i);
                if(rowlevel <= level) return i - 1;
                Debug.Assert(rowlevel == level + 1, "Jump in Level > 1");
                DataGridViewRow r = Rows[i];
                r.Visible = bShow;
                if (IsCollapsable(r.Index)) i = ShowGroupLines(r.Index, bShow && !IsCollapsed(r.Index));
            }
            return Rows.Count - 1;
        }

        /// <summary>
        /// Rows are shown or hidden before the flag is stored, and the row is then redrawn so its
        /// icon matches.
        /// </summary>
        protected void CollapseGroup(int index, bool collapse) {
            ShowGroupLines(index, !collapse);
            Rows[index].Cells[m_GroupCollapsedColumn].Value = collapse;
            InvalidateRow(index);
        }

        public void CollapseGroup(int index) { CollapseGroup(index, true); }
        public void ExpandGroup(int index) { CollapseGroup(index, false); }
        public void ToggleGroup(int index) { CollapseGroup(index, !IsCollapsed(index)); }

        /// <summary>
        /// Null and DBNull mean expanded. Any other value must be a bool.
        /// </summary>
        public bool IsCollapsed(int index) {
            object o = Rows[index].Cells[m_GroupCollapsedColumn].Value;
            if(o == null) return false;
            else if(o == DBNull.Value) return false;
            return (bool)o;
        }

        /// <summary>
        /// Only positive levels get an icon and can collapse. A level of -2 counts as level 2 for
        /// nesting but has no icon.
        /// </summary>
        public bool IsCollapsable(int index) {
            object o = Rows[index].Cells[m_GroupLevelColumn].Value;
            if (o == null) return false;
            else if (DBNull.Value.Equals(o)) return false;
            return (int)o > 0;
        }

        /// <summary>
        /// The absolute value lets negative levels nest like positive ones.
        /// </summary>
        private int RowGroupLevel(int index) {
            object o = Rows[index].Cells[m_GroupLevelColumn].Value;
            if (o == null) return 0;
            else if (DBNull.Value.Equals(o)) return 0;
            return Math.Abs((int)o);
        }

        /// <summary>
        /// Title rows span all visible columns, so any width change repaints the whole grid.
        /// </summary>
        protected override void OnColumnWidthChanged(DataGridViewColumnEventArgs e) {
            base.OnColumnWidthChanged(e);
            Invalidate();
        }

        /// <summary>
        /// Given in row-header cell coordinates to match the drawing in OnRowPostPaint. If the icon
        /// is 16 wide, level 2 gives x = 20 + 16 = 36.
        /// </summary>
        protected System.Drawing.Rectangle CollapsIconBounds(int level) {
            return new Rectangle(20 + Evdavik.BaseCtrl.Properties.Resources.CollapsePlus.Width * (level - 1), 3, 16, 16);
        }

        /// <summary>
        /// The hit test works because e.Location is relative to the row header cell, the same space
        /// as CollapsIconBounds.
        /// </summary>
        protected override void OnRowHeaderMouseClick(DataGridViewCellMouseEventArgs e) {
            base.OnRowHeaderMouseClick(e);
            if (IsCollapsable(e.RowIndex))
                if (CollapsIconBounds(RowGroupLevel(e.RowIndex)).Contains(e.Location))
                    ToggleGroup(e.RowIndex);
        }

        protected override void OnMouseClick(MouseEventArgs e) {
            base.OnMouseClick(e);
            // Mono raises no RowHeaderMouseClick for a click in the row header: it is raised here,
            // relative to the row's header cell.
            HitTestInfo hit = HitTest(e.X, e.Y);
            // The Mono.Runtime type exists only under Mono, so on .NET, which raises the event
            // itself, the handler is not called twice. Column -1 denotes the header.
            if (Type.GetType("Mono.Runtime") != null && hit.Type == DataGridViewHitTestType.RowHeader) {
                Rectangle row = GetRowDisplayRectangle(hit.RowIndex, false);
                OnRowHeaderMouseClick(new DataGridViewCellMouseEventArgs(-1, hit.RowIndex, e.X - row.Left, e.Y - row.Top, e));
            }
        }

        /// <summary>
        /// A new brush is returned on each call, and OnRowPostPaint disposes it.
        /// </summary>
        protected virtual Brush GetGroupForegroundBrush(DataGridViewRowPostPaintEventArgs e) {
            if ((e.State & DataGridViewElementStates.Selected) == DataGridViewElementStates.Selected) {
                return new SolidBrush(e.InheritedRowStyle.SelectionForeColor);
            } else {
                return new SolidBrush(e.InheritedRowStyle.ForeColor);
            }
        }

        /// <summary>
        /// The gradient spans the 50 pixels ending at the row bottom, so a 22-pixel row shows only
        /// its lightest lower part.
        /// </summary>
        protected virtual Brush GetGroupBackgroundBrush(DataGridViewRowPostPaintEventArgs e, Rectangle rowBounds) {
            return new LinearGradientBrush(new Point(0, rowBounds.Bottom - 50), new Point(0, rowBounds.Bottom), Color.RoyalBlue, Color.LightBlue);
        }

        /// <summary>
        /// Text is drawn into the full textArea but clipped to start after the row headers. With
        /// headers 41 wide and a scroll offset of 50, textArea.X is -9, so the clip starts at 42
        /// and is 51 narrower than textArea.
        /// </summary>
        protected virtual void OnGroupTitlePaint(DataGridViewRowPostPaintEventArgs e, Rectangle textArea, Brush forebrush) {
            object o = Rows.SharedRow(e.RowIndex).Cells[m_GroupTitleColumn].Value;
            if (o != null) {
                string t = o.ToString();
                RectangleF area = textArea;
                area.Width -= (this.RowHeadersWidth + 1) - area.X;
                area.X = this.RowHeadersWidth + 1;
                // The clip is restored from ClipBounds, a rectangle.
                RectangleF oldArea = e.Graphics.ClipBounds;
                e.Graphics.SetClip(area);
                e.Graphics.DrawString(t, e.InheritedRowStyle.Font, forebrush, textArea);
                e.Graphics.SetClip(oldArea);
            }
        }


        /// <summary>
        /// Non-title rows get the default post-paint. For title rows, exceptions are written to
        /// Debug output and swallowed, so a failing row does not stop the grid from painting.
        /// </summary>
        protected override void OnRowPostPaint(DataGridViewRowPostPaintEventArgs e) {
            try {
                if (!IsGroupTitleRow(e.RowIndex)) {
                    base.OnRowPostPaint(e);
                } else {
                    int indent = RowGroupLevel(e.RowIndex);
                    if (e.InheritedRowStyle.Font == null) e.InheritedRowStyle.ApplyStyle(DefaultCellStyle); // Mono hands an empty row style
                    if (IsCollapsable(e.RowIndex)) {
                        System.Drawing.Image collapsIcon = IsCollapsed(e.RowIndex) ? Evdavik.BaseCtrl.Properties.Resources.CollapsePlus : Evdavik.BaseCtrl.Properties.Resources.CollapseMinus;
                        // Drawing is clipped to the header strip, so a deep level's icon cannot
                        // spill into the cells, and the old clip is put back.
                        System.Drawing.Region oldRegion = e.Graphics.Clip;
                        e.Graphics.SetClip(new Rectangle(0, 0, RowHeadersWidth, Height));
                        e.Graphics.DrawImageUnscaled(collapsIcon, 20 + Evdavik.BaseCtrl.Properties.Resources.CollapsePlus.Width * (indent - 1), e.RowBounds.Top + 3);
                        e.Graphics.Clip = oldRegion;
                    }
                    // The width is the sum of the visible columns minus the scroll offset, plus 1.
                    // For columns of 100 and 80 and an offset of 30, that gives 151.
                    if (GroupTitleSpan) {
                        //gesamter Rectangle der Gruppe
                        System.Drawing.Rectangle rowBounds = new Rectangle(RowHeadersWidth, e.RowBounds.Top, System.Linq.Enumerable.Sum(System.Linq.Enumerable.Where(System.Linq.Enumerable.Cast<DataGridViewColumn>(Columns), c => c.Visible), c => c.Width) - HorizontalScrollingOffset + 1, e.RowBounds.Height);

                        //rowbounds darstellung ausgabebereich Header (überschrift) der Gruppe
                        System.Drawing.Rectangle textArea = rowBounds;
                        // Shifting left by the scroll offset makes the title scroll with the grid.
                        // The integer division rounds the height down to whole text lines, so a
                        // 25-pixel row with a 12-pixel font gives 24.
                        textArea.X -= HorizontalScrollingOffset;
                        textArea.Width += HorizontalScrollingOffset;
                        textArea.Y += 1;
                        textArea.Height = textArea.Height / e.InheritedRowStyle.Font.Height * e.InheritedRowStyle.Font.Height;
                        System.Drawing.Brush forebrush = null;
                        try {
                            forebrush = GetGroupForegroundBrush(e);
                            using (Brush backBrush = GetGroupBackgroundBrush(e, rowBounds)) {
                                e.Graphics.FillRectangle(backBrush, new Rectangle(rowBounds.Location, new Size(rowBounds.Width - 1, rowBounds.Height - 1)));
                            }
                            OnGroupTitlePaint(e, textArea, forebrush);
                        } finally {
                            forebrush.Dispose();
                        }

                        // The focus rectangle is drawn only on the current row.
                        if (CurrentCellAddress.Y == e.RowIndex) {
                            e.DrawFocus(rowBounds, true);
                        }
                    }
                }
            } catch (Exception ex) {
                Debug.WriteLine(ex.Message);
            }
        }

        protected override void OnRowPrePaint(DataGridViewRowPrePaintEventArgs e) {
            base.OnRowPrePaint(e);
            // A group row's background is not painted here, so its own fill in OnRowPostPaint is
            // what shows; data rows paint theirs.
            if (IsGroupTitleRow(e.RowIndex)) e.PaintParts &= ~DataGridViewPaintParts.Background;
        }

        protected override void Dispose(bool disposing) {
            if(disposing && (components != null)) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Wraps an empty initialization in BeginInit/EndInit and suspended layout.
        /// </summary>
        private void InitializeComponent() {
            ((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
            this.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this)).EndInit();
            this.ResumeLayout(false);

        }
    }
}
