using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using DDT;
using HistNav;

namespace Evdavik.Controls
{
    /// <summary>
    /// The panel of the favourites drop-down: the favourites tree with its root folder, a button
    /// that adds the node selected in NavigateTarget and one that makes a new folder. Names are
    /// edited in place, items are moved by drag and drop, and a click on a favourite goes there.
    /// </summary>
    public class FormFavourites : UserControl
    {
        public delegate void NavigatedToHandler(INavigateTarget target);
        public event NavigatedToHandler NavigatedTo;

        private DragDropTreeView m_tree;
        private Button m_add;
        private FavoriteFolder m_inventar;
        private TreeView m_target;

        public FormFavourites()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(FormFavourites));
            m_tree = new DragDropTreeView();
            m_tree.Dock = DockStyle.Fill;
            m_tree.HideSelection = false;
            m_tree.LabelEdit = true;
            m_tree.ImageList = new ImageList();
            foreach (string key in new string[] { "Folder", "FolderOpen", "Transparent" })
                m_tree.ImageList.Images.Add(key, (Image)resources.GetObject(key));
            m_tree.AfterLabelEdit += OnAfterLabelEdit;
            m_tree.NodeMouseClick += OnNodeMouseClick;
            m_tree.AfterExpand += OnExpandCollapse;
            m_tree.AfterCollapse += OnExpandCollapse;

            m_add = new Button();
            m_add.Text = "Hinzufügen";
            m_add.AutoSize = true;
            m_add.Click += OnAdd;
            Button folder = new Button();
            folder.Text = "Neuer Ordner";
            folder.AutoSize = true;
            folder.Click += OnNewFolder;
            FlowLayoutPanel buttons = new FlowLayoutPanel();
            buttons.Dock = DockStyle.Top;
            buttons.AutoSize = true;
            buttons.Controls.AddRange(new Control[] { m_add, folder });

            Controls.Add(m_tree);
            Controls.Add(buttons);
        }

        /// <summary>
        /// The drop-down that hosts this control takes its preferred size, which is the size set.
        /// </summary>
        public override System.Drawing.Size GetPreferredSize(System.Drawing.Size proposedSize)
        {
            return Size;
        }

        public FavoriteFolder FavoriteInventar
        {
            get { return m_inventar; }
            set
            {
                m_inventar = value;
                m_tree.Nodes.Clear();
                if (m_inventar != null)
                {
                    FavouriteTreeNode root = CreateNode(m_inventar);
                    m_tree.Nodes.Add(root);
                    root.Expand();
                }
            }
        }

        /// <summary>
        /// The tree whose selected node the add button takes as a new favourite.
        /// </summary>
        public TreeView NavigateTarget
        {
            get { return m_target; }
            set { m_target = value; }
        }

        /// <summary>
        /// Only a navigable node selected in NavigateTarget can be added.
        /// </summary>
        public void UpdateTarget()
        {
            m_add.Enabled = m_inventar != null && m_target != null && m_target.SelectedNode is INavigateTarget;
        }

        private FavouriteTreeNode CreateNode(FavoriteItem item)
        {
            FavouriteTreeNode node = new FavouriteTreeNode(item);
            if (item is FavoriteFolder)
                foreach (FavoriteItem child in (item as FavoriteFolder).Favourites)
                    node.Nodes.Add(CreateNode(child));
            return node;
        }

        /// <summary>
        /// The selected folder, the folder of the selected favourite, or else the root.
        /// </summary>
        private FavouriteTreeNode SelectedFolder()
        {
            FavouriteTreeNode node = m_tree.SelectedNode as FavouriteTreeNode;
            if (node != null && !node.Item.IsFolder)
                node = node.Parent as FavouriteTreeNode;
            return node ?? (FavouriteTreeNode)m_tree.Nodes[0];
        }

        private FavouriteTreeNode AddItem(FavoriteItem item)
        {
            FavouriteTreeNode folder = SelectedFolder();
            (folder.Item as FavoriteFolder).AddItem(item);
            FavouriteTreeNode node = new FavouriteTreeNode(item);
            folder.Nodes.Add(node);
            folder.Expand();
            return node;
        }

        private void OnAdd(object sender, EventArgs e)
        {
            UpdateTarget();
            if (m_add.Enabled)
                m_tree.SelectedNode = AddItem(new Favorite((INavigateTarget)m_target.SelectedNode));
        }

        private void OnNewFolder(object sender, EventArgs e)
        {
            if (m_inventar == null)
                return;
            FavouriteTreeNode node = AddItem(new FavoriteFolder("Neuer Ordner"));
            m_tree.SelectedNode = node;
            node.BeginEdit();
        }

        private void OnAfterLabelEdit(object sender, NodeLabelEditEventArgs e)
        {
            // A cancelled edit gives a null label and keeps the old name.
            if (!string.IsNullOrEmpty(e.Label))
                (e.Node as FavouriteTreeNode).Item.NodeTitle = e.Label;
        }

        private void OnExpandCollapse(object sender, TreeViewEventArgs e)
        {
            FavouriteTreeNode node = e.Node as FavouriteTreeNode;
            if (node != null)
                node.ImageKey = node.SelectedImageKey = node.Item.ImageKey(node.IsExpanded, false);
        }

        private void OnNodeMouseClick(object sender, TreeNodeMouseClickEventArgs e)
        {
            FavouriteTreeNode node = e.Node as FavouriteTreeNode;
            if (node == null || !(node.Item is Favorite))
                return;
            Favorite fav = node.Item as Favorite;
            fav.NavigateTo();
            if (NavigatedTo != null)
                NavigatedTo(fav.Target);
        }
    }
}
