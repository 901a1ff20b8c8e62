/*
 * Binds a tree node to the page control it shows and lets the navigation history reach it by its
 * path in the tree. The table members search the page's whole control tree for TableViews on every
 * call, so copy, selection and render info reflect the current page and nothing is cached.
 * Subclasses override the virtual hooks to supply titles, fill the page and refuse leaving or
 * entering.
 */
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using HistNav;
using Evdavik.Elements.Table;
using Evdavik.Render;

namespace Evdavik.Nodes
{
    /// <summary>
    /// A node of the navigation tree that shows a page (its control) in the detail panel and can be
    /// navigated to by the history. Its tables are the TableViews on that page.
    /// </summary>
    public class FormNode : TreeNode, INavigateTarget
    {
        /// <summary>
        /// Static, so one subscription hears renames of every FormNode; the sender tells which node
        /// it was.
        /// </summary>
        public delegate void RenamedHandler(FormNode sender);
        public static event RenamedHandler Renamed;

        /// <summary>
        /// May be null; control(), Refresh and every table member check for that.
        /// </summary>
        protected Control m_control;

        public FormNode(string text, Control control)
            : base(text)
        {
            m_control = control;
        }

        /// <summary>
        /// The table members and Refresh go through this virtual method, not the field, so an
        /// override that builds the page on demand also changes where tables are searched.
        /// </summary>
        public virtual Control control()
        {
            return m_control;
        }

        public virtual string AppTitle { get { return null; } }
        public virtual Image HomeImage { get { return null; } }
        public virtual string InfoText { get { return string.Empty; } }

        public virtual string heading()
        {
            return Text;
        }

        /// <summary>
        /// FullPath joins the texts of the node and its ancestors with the tree's path separator,
        /// so the ID changes when any of them is renamed or moved, and it needs the node to be in a
        /// tree.
        /// </summary>
        public NodeID NodeUniqueID
        {
            get { return new NodeID(FullPath); }
        }

        public virtual void Activate() { }
        public virtual void Deactivate() { }
        public virtual void OnLeave() { }

        /// <summary>
        /// Called after the page is placed in the detail panel, to fill it from the document.
        /// </summary>
        public virtual void ToForm() { }

        public virtual void Refresh()
        {
            if (control() != null)
                control().Refresh();
        }

        /// <summary>
        /// True when node is this node or one of its parents.
        /// </summary>
        public bool HasParent(FormNode node)
        {
            // For a path A\B\C, C.HasParent(A) checks C, then B, then A and returns true; the
            // root's null Parent ends the walk.
            for (TreeNode n = this; n != null; n = n.Parent)
                if (n == node)
                    return true;
            return false;
        }

        public void GotoNode(string name)
        {
            if (TreeView == null)
                return;
            // The name is matched against full paths such as "A\B", not a node's own text; an
            // unknown path leaves the selection unchanged.
            FormNode target = NodeResolver.Find(TreeView.Nodes, name);
            if (target != null)
                TreeView.SelectedNode = target;
        }

        #region Tabellen
        protected List<TableView> TableViews()
        {
            // A fresh list on every call, from a depth-first walk that visits each parent before
            // its children, in Controls order.
            List<TableView> res = new List<TableView>();
            if (control() != null)
                Collect(control(), res);
            return res;
        }

        private static void Collect(Control c, List<TableView> res)
        {
            // A TableView is still searched below, so a table nested inside another view is listed
            // after it.
            if (c is TableView)
                res.Add((TableView)c);
            foreach (Control child in c.Controls)
                Collect(child, res);
        }

        public virtual TableRenderInfo[] GetTables()
        {
            List<TableRenderInfo> res = new List<TableRenderInfo>();
            foreach (TableView tv in TableViews())
                res.Add(new TableRenderInfo(tv.Table));
            return res.ToArray();
        }

        public virtual bool ContainsTables
        {
            get { return TableViews().Count > 0; }
        }

        public virtual bool IsTableSelected
        {
            get { return GetSelectedTable() != null; }
        }

        /// <summary>
        /// The table whose view holds the focus, or null.
        /// </summary>
        public virtual DataTable GetSelectedTable()
        {
            // ContainsFocus is also true when a child of the view has the focus, so with nested
            // views the outer one, found first, is returned.
            foreach (TableView tv in TableViews())
                if (tv.ContainsFocus)
                    return tv.Table;
            return null;
        }

        public virtual bool Copyable
        {
            get { return ContainsTables; }
        }

        /// <summary>
        /// The selected table, else all tables of the page, as tab-separated text.
        /// </summary>
        public virtual DataObject GetCopyDataObject()
        {
            StringBuilder sb = new StringBuilder();
            DataTable selected = GetSelectedTable();
            if (selected != null)
                TableRenderInfo.AppendText(sb, selected);
            else
                foreach (TableRenderInfo t in GetTables())
                    TableRenderInfo.AppendText(sb, t.GetTable());
            // No tables, or only tables that add no text, give null rather than an empty
            // DataObject.
            if (sb.Length == 0)
                return null;
            DataObject d = new DataObject();
            // The same string is stored as Unicode and as plain text, so targets that read either
            // format get it.
            d.SetData(DataFormats.UnicodeText, sb.ToString());
            d.SetData(DataFormats.Text, sb.ToString());
            return d;
        }
        #endregion

        #region INavigateTarget
        public bool IsValid()
        {
            return TreeView != null;
        }

        public void NavigateTo()
        {
            if (TreeView != null && TreeView.SelectedNode != this)
                TreeView.SelectedNode = this;
        }

        public string NavigationID { get { return NodeUniqueID.name; } }
        public string ShortName { get { return Text; } }
        string INavigateTarget.FullName { get { return FullPath; } }
        public virtual bool CanLeave() { return true; }
        public virtual bool CanEnter() { return true; }
        public virtual void BeforeEnter() { }
        public virtual void BeforeLeave() { }
        public virtual void AfterEnter() { }
        public virtual void AfterLeave() { }
        #endregion
    }
}
