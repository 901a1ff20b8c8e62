/*
 * Wires back, forward and favourites toolbar buttons to a NavigatorStack, and models favourites as
 * an XML-serializable tree of folders and entries shown in a TreeView whose nodes support drag and
 * drop. FavNavAgent owns one backward list, one forward list and one favourites drop-down. It
 * registers commands in its constructor, attaches toolbar buttons in Initialize, and keeps each
 * command's Enabled state in step with the navigator through its Modified event. The lists rebuild
 * their items each time their drop-down opens and turn a picked index into a relative Step.
 * Favorites are serialized by ID and re-linked to live targets through Validate, while
 * FavouriteTreeNode moves items by editing the tree and the folder list at the same index.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Evdavik.Controls;
using Evdavik.Commands;


using System.Xml.Serialization;
using System.Xml;
using Evdavik.BaseData;
using DDT;
using IDropTarget = DDT.IDropTarget;


using Evdavik;

namespace HistNav
{
    /// <summary>
    /// Connects the three drop-down helpers to CommandAgent.Main and to the current NavigatorStack.
    /// </summary>
    public class FavNavAgent
    {
        private DropDownList backward;
        private DropDownList forward;
        private DropDownFavourites favourites;

        protected NavigatorStack m_target;

        /// <summary>
        /// The "Backward" and "Forward" commands are registered here so that Initialize can look
        /// them up by name later; the favourites form, however, is only created once Initialize
        /// runs.
        /// </summary>
        public FavNavAgent()
        {
            backward = new BackwardDropDownList();
            forward = new ForwardDropDownList();
            favourites = new DropDownFavourites();

            CommandAgent.Main.SetCommand("Backward", backward.OnButtonClick);
            CommandAgent.Main.SetCommand("Forward", forward.OnButtonClick);
        }

        /// <summary>
        /// Call this after Initialize: the form that receives the folder is created in
        /// DropDownFavourites.SetButton and is null before that.
        /// </summary>
        public void SetFavourites(FavoriteFolder Inventar)
        {
            favourites.SetFavourites(Inventar);
        }

        public NavigatorStack Navigator
        {
            get
            {
                return m_target;
            }
            // Detaches from the old stack before replacing it, so a discarded navigator no longer
            // drives these buttons, and hands the same stack to both lists. It then calls the
            // handler once to set Enabled right away instead of waiting for the next modification.
            // The lists' click and drop-down handlers dereference this stack, so it should be set
            // before the buttons are used.
            set
            {
                if (m_target != null) m_target.Modified -= OnNavigatorModified;
                m_target = value;
                backward.Navigator = value;
                forward.Navigator = value;
                
                if(m_target!=null)
                {
                    m_target.Modified += OnNavigatorModified;
                    OnNavigatorModified(m_target, m_target.Current);
                }
            }
        }
        
        /// <summary>
        /// Each split button is added to its named command and given its list drop-down; the
        /// favourites button gets a hosted form that works against treeview.
        /// </summary>
        public void Initialize(ToolStripSplitButton toolBackward, ToolStripSplitButton toolForward, ToolStripDropDownButton toolFavourites, TreeView treeview)
        {
            CommandAgent.Main["Backward"].AddItem(toolBackward);
            CommandAgent.Main["Forward"].AddItem(toolForward);

            backward.SetButton(toolBackward);
            forward.SetButton(toolForward);

            favourites.SetButton(toolFavourites, treeview);
        }

        /// <summary>
        /// Enabled simply mirrors CanBackward and CanForward; newnode is not used.
        /// </summary>
        private void OnNavigatorModified(NavigatorStack nav, INavigateTarget newnode)
        {
            CommandAgent.Main["Backward"].Enabled = nav.CanBackward;
            CommandAgent.Main["Forward"].Enabled = nav.CanForward;
        }
    }

    /// <summary>
    /// Base for a split button whose drop-down hosts a single ListBox. Subclasses supply the item
    /// texts, the main-click action and how a chosen index becomes a navigator step.
    /// </summary>
    public abstract class DropDownList
    {
        private ToolStripSplitButton m_tool;
        private ToolStripDropDown m_drop;
        private ListBox m_listbox;

        protected NavigatorStack m_target;

        /// <summary>
        /// Creates a fresh drop-down and adds the host as its first item, which DropDownOpening
        /// relies on when it reaches the ListBox through DropDownItems[0]. IntegralHeight false
        /// lets the list keep any height instead of snapping to whole rows.
        /// </summary>
        public void SetButton(ToolStripSplitButton tool)
        {
            m_drop = new ToolStripDropDown();
            m_tool = tool;
            m_tool.DropDown = m_drop;
            m_tool.DropDown.Padding = Padding.Empty;
            m_tool.AutoToolTip = false;

            m_listbox = new ListBox();
            m_listbox.IntegralHeight = false;
            m_listbox.Width = 100;
            m_listbox.SelectionMode = SelectionMode.One;
            m_listbox.Click += this.OnListClick;

            ToolStripControlHost host = new ToolStripControlHost(m_listbox);
            host.Margin = Padding.Empty;
            m_tool.DropDownItems.Add(host);

            m_tool.DropDownOpening += this.DropDownOpening;
        }

        /// <summary>
        /// Rebuilds the list from GetItems on every opening, so the entries reflect the navigator
        /// at that moment. BeginUpdate and EndUpdate suppress repainting between Clear and
        /// AddRange.
        /// </summary>
        private void DropDownOpening(object sender, EventArgs e)
        {
            ListBox list = (ListBox)((ToolStripControlHost)((ToolStripSplitButton)sender).DropDownItems[0]).Control;
            list.BeginUpdate();
            list.Items.Clear();
            list.Items.AddRange(GetItems());
            list.EndUpdate();
        }

        protected abstract string[] GetItems();
        protected abstract void ButtonClick();

        public void OnButtonClick(object sender, EventArgs e)
        {
            ButtonClick();
        }

        public NavigatorStack Navigator
        {
            get
            {
                return m_target;
            }
            set
            {
                m_target = value;
            }
        }

        protected abstract void Select(int n);
        /// <summary>
        /// SelectedIndex is -1 when nothing is selected; in that case the drop-down is only closed.
        /// </summary>
        private void OnListClick(object sender, EventArgs e)
        {
            int selected = ((ListBox)sender).SelectedIndex;
            if (selected >= 0) Select(selected);
            m_drop.Close();
        }
    }
    /// <summary>
    /// The n-th entry is treated as n+1 steps back: index 0 gives Step(-1), index 2 gives Step(-3).
    /// </summary>
    public class BackwardDropDownList : DropDownList
    {
        protected override void Select(int n)
        {
            m_target.Step(-n - 1);
        }
        protected override string[] GetItems()
        {
            return m_target.FullBackwardList();
        }
        /// <summary>
        /// Steps only while CanBackward holds, so a click with no history behind does nothing.
        /// </summary>
        protected override void ButtonClick()
        {
            if (m_target.CanBackward) m_target.Step(-1);
        }
    }
    /// <summary>
    /// Mirror of the backward list with positive steps: index 0 gives Step(1), index 2 gives
    /// Step(3).
    /// </summary>
    public class ForwardDropDownList : DropDownList
    {
        protected override void Select(int n)
        {
            m_target.Step(n+1);
        }
        protected override string[] GetItems()
        {
            return m_target.FullForwardList();
        }
        protected override void ButtonClick()
        {
            if (m_target.CanForward) m_target.Step(1);
        }

    }

    /// <summary>
    /// Hosts a FormFavourites in the drop-down instead of a list, and closes the drop-down once the
    /// form reports that it navigated.
    /// </summary>
    public class DropDownFavourites
    {
        private ToolStripDropDownButton m_tool;
        private ToolStripDropDown m_drop;
        private FormFavourites m_form;
        private TreeView m_treeview;

        public void SetButton(ToolStripDropDownButton tool, TreeView tree)
        {
            m_treeview = tree;
            m_drop = new ToolStripDropDown();
            m_tool = tool;
            m_tool.DropDown = m_drop;
            m_tool.DropDown.Padding = Padding.Empty;
            m_tool.AutoToolTip = false;

            m_form = new FormFavourites();
            m_form.Size = new System.Drawing.Size(200, 200);
            m_form.NavigatedTo += this.NavigatedTo;
            ToolStripControlHost host = new ToolStripControlHost(m_form);
            host.Margin = Padding.Empty;
            m_tool.DropDownItems.Add(host);

            m_tool.DropDownOpening += this.DropDownOpening;
        }
        public void SetFavourites(FavoriteFolder inventar)
        {
            m_form.FavoriteInventar = inventar;
        }
        /// <summary>
        /// Reassigns the tree view and calls UpdateTarget on each opening, so the form works
        /// against the tree's current state.
        /// </summary>
        private void DropDownOpening(object sender, EventArgs e)
        {
            FormFavourites form = (FormFavourites)((ToolStripControlHost)((ToolStripDropDownButton)sender).DropDownItems[0]).Control;
            form.NavigateTarget= m_treeview;
            form.UpdateTarget();
        }
        private void NavigatedTo(INavigateTarget nt)
        {
            m_drop.Close();
        }
    }

    /// <summary>
    /// Common base for favourites tree entries; in this code only FavoriteFolder.Name raises
    /// PropertyChanged.
    /// </summary>
    public abstract class FavoriteItem :INotifyPropertyChanged
    {
        public abstract bool IsFolder
        {
            get;
        }
        public abstract string NodeTitle
        {
            get;
            set;
        }
        public abstract string ImageKey(bool Expanded, bool Selected);
        public abstract string ToolTip
        {
            get;
        }
        public abstract void Validate(INodeResolver ns);

        #region INotifyPropertyChanged Members

        public event PropertyChangedEventHandler PropertyChanged;
        protected virtual void OnPropertyChanged(string item)
        {
            if (PropertyChanged != null)
                PropertyChanged(this, new PropertyChangedEventArgs(item));
        }

        #endregion
    }
    /// <summary>
    /// Leaf entry. Only ID is written to XML; after loading, Target stays null until Validate
    /// resolves the ID.
    /// </summary>
    public class Favorite : FavoriteItem
    {
        private INavigateTarget m_target;
        private string m_customname;
        private string m_id;
        /// <summary>
        /// Reads NavigationID immediately, so nt must not be null.
        /// </summary>
        public Favorite(INavigateTarget nt)
        {
            m_target = nt;
            m_id = m_target.NavigationID;
        }
        /// <summary>
        /// Parameterless form for XmlSerializer; it leaves both the ID and the target unset.
        /// </summary>
        public Favorite() { }
        [XmlIgnore]
        public INavigateTarget Target
        {
            get
            {
                return m_target;
            }
        }
        /// <summary>
        /// Does nothing when the target is unresolved or no longer valid.
        /// </summary>
        public void NavigateTo()
        {
            if (m_target != null)
                if (m_target.IsValid())
                    m_target.NavigateTo();
        }
        [XmlAttribute("ID")]
        public string ID
        {
            get
            {
                return m_id;
            }
            set
            {
                m_id = value;
            }
        }
        public override bool IsFolder
        {
            get
            {
                return false;
            }
        }
        /// <summary>
        /// The title falls back in order: custom name, then target FullName, then stored ID. For
        /// example, if Validate leaves the target null, the ID itself is shown. The custom name has
        /// no serialized property of its own, so it is not written to XML.
        /// </summary>
        [XmlIgnore]
        public override string NodeTitle
        {
            get
            {
                if (string.IsNullOrEmpty(m_customname))
                    return m_target != null ? m_target.FullName : m_id;
                else
                    return m_customname;
            }
            set
            {
                m_customname = value;
            }
        }
        /// <summary>
        /// Uses the target's key when it has a non-empty one, otherwise "Transparent", so the
        /// result is never empty.
        /// </summary>
        public override string ImageKey(bool Expanded, bool Selected)
        {
            string key = "Transparent";
            if (m_target != null)
                if (!string.IsNullOrEmpty(m_target.ImageKey))
                    key = m_target.ImageKey;
            return key;
        }
        public override string ToolTip
        {
            get
            {
                return null;
            }
        }
        /// <summary>
        /// Replaces the target with whatever the resolver returns for the stored ID, including any
        /// earlier target.
        /// </summary>
        public override void Validate(INodeResolver ns)
        {
            m_target = ns.ResolveNode(ID);
        }
    }

    /// <summary>
    /// XmlInclude lets the serializer accept Favorite where FavoriteItem is declared. The two
    /// XmlArrayItem attributes choose each element's tag by its runtime type, so folders can nest.
    /// </summary>
    [XmlInclude(typeof(Favorite))]
    public class FavoriteFolder :FavoriteItem
    {
        private List<FavoriteItem> m_favourites;
        private string m_name;

        public FavoriteFolder()
        {
            m_favourites=new List<FavoriteItem>();
        }
        public FavoriteFolder(string name)
        {
            m_favourites = new List<FavoriteItem>();
            m_name = name;
        }

        [XmlArrayItem(typeof(FavoriteFolder))]
        [XmlArrayItem(typeof(Favorite))]
        public List<FavoriteItem> Favourites
        {
            get
            {
                return m_favourites;
            }
            set
            {
                m_favourites = value;
            }
        }
        /// <summary>
        /// Name is the serialized title. Its setter raises PropertyChanged so tree nodes refresh,
        /// whereas setting NodeTitle changes the same field without notification.
        /// </summary>
        [XmlAttribute("Name")]
        public string Name
        {
            get
            {
                return m_name;
            }
            set
            {
                m_name = value;
                OnPropertyChanged("Name");
            }
        }
        public override bool IsFolder
        {
            get
            {
                return true;
            }
        }
        [XmlIgnore]
        public override string NodeTitle
        {
            get
            {
                return m_name;
            }
            set
            {
                m_name = value;
            }
        }
        public override string ImageKey(bool Expanded, bool Selected)
        {
            return Expanded ? "FolderOpen" : "Folder";
        }
        public override string ToolTip
        {
            get
            {
                return null;
            }
        }
        /// <summary>
        /// These methods edit only the list. Callers that also display a tree must change the node
        /// at the same position, as FavouriteTreeNode does.
        /// </summary>
        public void AddItem(FavoriteItem item)
        {
            m_favourites.Add(item);
        }
        public void Insert(int index, FavoriteItem item)
        {
            m_favourites.Insert(index, item);
        }
        public void RemoveItem(FavoriteItem item)
        {
            m_favourites.Remove(item);
        }
        public void RemoveAt(int index)
        {
            m_favourites.RemoveAt(index);
        }
        public int IndexOf(FavoriteItem item)
        {
            return m_favourites.IndexOf(item);
        }

        /// <summary>
        /// Recurses through subfolders, so every Favorite below this folder gets resolved.
        /// </summary>
        public override void Validate(INodeResolver ns)
        {
            foreach (FavoriteItem fav in m_favourites)
                fav.Validate(ns);
        }
    }

    /// <summary>
    /// Tree node wrapping one FavoriteItem; its drop methods keep the child-node order identical to
    /// the wrapped folder's list.
    /// </summary>
    public class FavouriteTreeNode : TreeNode, IDropTarget, IDragDropNode, IDragSource, IDragData, IDropTargetSibling
    {
        //Variables
        protected const string formatname = "graph.risiko.xml";
        private FavoriteItem m_item;

        /// <summary>
        /// Assigning Item first subscribes to its PropertyChanged. An empty image key sets
        /// ImageIndex to -1.
        /// </summary>
        public FavouriteTreeNode(FavoriteItem item)
        {
            Item = item;
            Text = item.NodeTitle;
            ImageKey = item.ImageKey(false, false);
            SelectedImageKey = item.ImageKey(false, true);
            if (string.IsNullOrEmpty(ImageKey)) ImageIndex = -1;
        }

        public void UpdateTitle()
        {
            Text = Item.NodeTitle;
        }

        #region IDropTarget, IDragDropNode, IDragSource members

        public void ParentRemoveChild(IDragData element)
        {
        }
        /// <summary>
        /// Removes the dragged node from its old parent; the SourceDeleted flag stops a second
        /// removal for the same drop.
        /// </summary>
        protected void PrepareMove(DropData drop)
        {
            FavouriteTreeNode tn = drop.element as FavouriteTreeNode;
            if (!drop.SourceDeleted)
            {
                tn.DeleteSource();
                drop.SourceDeleted = true;
            }
        }
        /// <summary>
        /// Removal happens before IndexOf so the index matches the shortened list. Example: with
        /// children A, B, C, dragging A before C leaves B, C; C is at index 1, and A is inserted
        /// there, giving B, A, C in both the tree and the folder. If oldchild is not a child here,
        /// the element has still been taken from its old place.
        /// </summary>
        public void ParentInsertChildBefore(DropData drop)
        {
            PrepareMove(drop);
            int i = Nodes.IndexOf(drop.oldchild as FavouriteTreeNode);
            if (i >= 0)
            {
                Nodes.Insert(i, drop.element as FavouriteTreeNode);
                FavoriteFolder f = Item as FavoriteFolder;
                f.Insert(i, (drop.element as FavouriteTreeNode).Item);
            }
        }
        /// <summary>
        /// Works like the insert-before case but uses i+1. Dropping A after B among A, B, C removes
        /// A, finds B at 0, and inserts at 1, giving B, A, C.
        /// </summary>
        public void ParentInsertChildAfter(DropData drop)
        {
            PrepareMove(drop);
            int i = Nodes.IndexOf(drop.oldchild as FavouriteTreeNode);
            if (i >= 0)
            {
                Nodes.Insert(i + 1, drop.element as FavouriteTreeNode);
                FavoriteFolder f = Item as FavoriteFolder;
                f.Insert(i + 1, (drop.element as FavouriteTreeNode).Item);
            }
        }

        /// <summary>
        /// Appends to the end of both the node collection and the folder list; this node's Item
        /// must be a folder, which CanDrop checks.
        /// </summary>
        public void DropInside(DropData drop)
        {
            PrepareMove(drop);
            FavouriteTreeNode tn = drop.element as FavouriteTreeNode;

            Nodes.Add(tn);
            (Item as FavoriteFolder).AddItem(tn.Item);
        }

        /// <summary>
        /// Returns the node stored under formatname, or null when the payload under that format is
        /// anything else.
        /// </summary>
        public IDragData FromDragData(IDataObject data)
        {
            Object obj = data.GetData(formatname);
            if (obj is FavouriteTreeNode) return (FavouriteTreeNode)obj;
            return null;
        }
        DragDropEffects IDragSource.GetAllowedEffects()
        {
            return DragDropEffects.Copy | DragDropEffects.Move;
        }
        /// <summary>
        /// Accepts a drop only when this node wraps a folder and the data carries a
        /// FavouriteTreeNode under formatname; leaves and foreign drags are refused.
        /// </summary>
        public bool CanDrop(IDataObject data)
        {
            if (!Item.IsFolder) return false;
            if (Array.IndexOf(data.GetFormats(), formatname) < 0)
                return false;
            else
            {
                return FromDragData(data) != null;
            }
        }

        public Color DTBackColor
        {
            get
            {
                return BackColor;
            }
            set
            {
                BackColor = value;
            }
        }

        public Rectangle DTBounds
        {
            get { return Bounds; }
        }

        /// <summary>
        /// Stores this node itself in the data object, so a drop moves the live node together with
        /// its item.
        /// </summary>
        public IDataObject CreateDragData()
        {
            return new DataObject(formatname, this);
        }

        /// <summary>
        /// Updates the parent folder's list and then the tree. Both steps require the parent to be
        /// a FavouriteTreeNode wrapping a folder.
        /// </summary>
        public void DeleteSource()
        {
            ((Parent as FavouriteTreeNode).Item as FavoriteFolder).RemoveItem(Item);
            Parent.Nodes.Remove(this);
        }

        public bool HasDragDropParent()
        {
            return Parent is IDropTarget;
        }

        public IDropTarget DragDropParent()
        {
            return Parent as IDropTarget;
        }

        #endregion

        /// <summary>
        /// Switching items moves the PropertyChanged subscription, so the old item can no longer
        /// rename this node.
        /// </summary>
        public FavoriteItem Item
        {
            get
            {
                return m_item;
            }
            set
            {
                if (m_item != null) m_item.PropertyChanged -= this.OnPropertyModified;
                m_item = value;
                if (m_item != null) m_item.PropertyChanged += this.OnPropertyModified;
            }
        }
        /// <summary>
        /// Only "Name" changes refresh Text, which is read back through the sender's NodeTitle.
        /// </summary>
        protected void OnPropertyModified(object sender, PropertyChangedEventArgs args)
        {
            if (args.PropertyName == "Name")
                Text = (sender as FavoriteItem).NodeTitle;
        }
    }

}
