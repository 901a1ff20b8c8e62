/*
 * A TreeView that serves both as a drag source and as a drop target for nodes implementing the
 * drag-drop interfaces. OnItemDrag starts a drag from a node that implements IDragSource. During
 * the drag, OnDragOver hit-tests the node under the cursor, picks before, after or inside, and
 * records that choice through SetDropTarget. OnDragDrop then hands a DropData to the target or to
 * its parent. PrepareMove detaches or clones the element and sets SourceDeleted, which clears the
 * shared source so that OnItemDrag does not delete it again. WndProc draws the before/after
 * insertion line during custom draw.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Drawing;
using System.Diagnostics;

using System.Runtime.InteropServices;


namespace DDT
{
    public class DragDropTreeView : TreeView, IDropTarget, IDragDropNode
    {

        /// <summary>
        /// Where a drop goes relative to the target node: as its sibling before it, as its child,
        /// or as its sibling after it.
        /// </summary>
        protected enum dropaction { none = 0, before = 1, inside = 2, after = 3 }
        /// <summary>
        /// Changed only through SetDropTarget, which keeps the highlight and the invalidated area
        /// in step with them.
        /// </summary>
        protected dropaction m_dropaction;
        protected IDragDropNode m_droptarget;
        // One drag at a time: the source is shared, so a drop into another tree clears it as well.
        protected static IDragSource m_dragsource;

        public DragDropTreeView()
            : base()
        {
            // Without AllowDrop the control receives none of the drag events overridden below.
            this.AllowDrop = true;
        }

        public bool CanDrop(IDataObject data)
        {
            // Only the presence of this custom format is checked, not its contents.
            return (Array.IndexOf(data.GetFormats(), "graph.risiko.xml") >= 0);
        }

        public void DropInside(DropData drop)
        {
            this.PrepareMove(drop);
            this.Nodes.Add((TreeNode)drop.element);
        }
 
        public IDragData FromDragData(IDataObject data)
        {
            // GetData yields null when the format is absent, and the cast passes that null
            // through.
            return (IDragData)(data.GetData("graph.risiko.xml"));
        }   
        protected virtual IDragData FromDragObject(IDataObject d)
        {
            return (null);
        }

        private void InitializeComponent()
        {
            this.SuspendLayout();
            this.AllowDrop = true;
            this.HideSelection = false;
            this.ResumeLayout(false);
        }
        protected override void OnDragDrop(DragEventArgs drgevent)
        {
            base.OnDragDrop(drgevent);
            // Effect starts at None so that a drop with no accepting target reports no effect back
            // to DoDragDrop; holding Shift or Ctrl makes it a copy, otherwise a move.
            drgevent.Effect = DragDropEffects.None;
            DragDropEffects action = (Control.ModifierKeys & (Keys.Shift | Keys.Control)) != 0 ? DragDropEffects.Copy : DragDropEffects.Move;
            if (this.DropTarget != null)
            {
                // Before and after drops are made by the target's parent through
                // IDropTargetSibling, which needs a parent that accepts this data.
                if ((this.CurrentAction == DragDropTreeView.dropaction.before | this.CurrentAction == DragDropTreeView.dropaction.after) && this.DropTarget is IDropTargetSibling && ((IDropTargetSibling)this.DropTarget).HasDragDropParent() && ((IDropTargetSibling)this.DropTarget).DragDropParent().CanDrop(drgevent.Data))
                {
                    // The target node goes into oldchild so the parent can find the insertion
                    // index from it.
                    DropData drop = new DropData(((IDropTargetSibling)this.DropTarget).DragDropParent().FromDragData(drgevent.Data), action, this.DropTarget);
                    if (this.CurrentAction == DragDropTreeView.dropaction.before)
                    {
                        ((IDropTargetSibling)this.DropTarget).DragDropParent().ParentInsertChildBefore(drop);
                    }
                    if (this.CurrentAction == DragDropTreeView.dropaction.after)
                    {
                        ((IDropTargetSibling)this.DropTarget).DragDropParent().ParentInsertChildAfter(drop);
                    }
                    // Once the element has been detached here, clearing the source keeps
                    // OnItemDrag, in whichever tree the drag began, from calling DeleteSource on a
                    // node already taken out of its old place.
                    if (drop.SourceDeleted)
                    {
                        m_dragsource = null;
                    }
                    // Reporting the effect tells the source's DoDragDrop whether anything was
                    // done.
                    drgevent.Effect = action;
                }
                // An inside drop is handed to the target node itself, if it accepts the data.
                if (this.CurrentAction == DragDropTreeView.dropaction.inside && this.DropTarget is IDropTarget && ((IDropTarget)this.DropTarget).CanDrop(drgevent.Data))
                {
                    DropData drop = new DropData(((IDropTarget)this.DropTarget).FromDragData(drgevent.Data), action, this.DropTarget);
                    ((IDropTarget)this.DropTarget).DropInside(drop);
                    if (drop.SourceDeleted)
                    {
                        m_dragsource = null;
                    }
                    drgevent.Effect = action;
                }
                // Clears the highlight and the insertion line once the drop is handled.
                this.SetDropTarget(null, DragDropTreeView.dropaction.none);
            }
        }
        protected override void OnDragLeave(EventArgs e)
        {
            base.OnDragLeave(e);
            this.SetDropTarget(null, DragDropTreeView.dropaction.none);
        }
        protected override void OnDragOver(DragEventArgs drgevent)
        {
            base.OnDragOver(drgevent);
            // Drag coordinates arrive in screen space and must be made client-relative for
            // GetNodeAt.
            Point TargetPoint = this.PointToClient(new Point(drgevent.X, drgevent.Y));
            TreeNode TargetNode = this.GetNodeAt(TargetPoint);
            // The dragged node is no target for itself nor for any node of its own subtree.
            IDragData dragged = FromDragData(drgevent.Data);
            // Walks up from the hovered node; dragging node A over A's grandchild reaches A on the
            // second step and discards the target.
            for (TreeNode n = TargetNode; n != null; n = n.Parent)
                if ((object)n == dragged) TargetNode = null;
            // Cleared first on every move so that the previous position's highlight never stays.
            this.SetDropTarget(null, DragDropTreeView.dropaction.none);
            drgevent.Effect = DragDropEffects.None;
            if (TargetNode != null)
            {
                bool CanDropInside = TargetNode is IDropTarget && ((IDropTarget)TargetNode).CanDrop(drgevent.Data);
                if (TargetNode is IDropTargetSibling)
                {
                    IDropTargetSibling SiblingNode = (IDropTargetSibling)TargetNode;
                    if (SiblingNode.HasDragDropParent() && SiblingNode.DragDropParent().CanDrop(drgevent.Data))
                    {
                        // With inside drops allowed, only the top and bottom 3 px choose sibling
                        // placement; otherwise the halves decide. For bounds Top 100 and Height
                        // 16, inside allowed gives before at y 100–102, after at 114–115 and
                        // inside between; otherwise y up to 108 is before and the rest after.
                        if ((CanDropInside & TargetPoint.Y - TargetNode.Bounds.Top < 3) | (!CanDropInside & TargetPoint.Y <= TargetNode.Bounds.Top + TargetNode.Bounds.Height / 2.0))
                        {
                            drgevent.Effect = (Control.ModifierKeys & (Keys.Shift | Keys.Control)) != 0 ? DragDropEffects.Copy : DragDropEffects.Move;
                            this.SetDropTarget((IDragDropNode)TargetNode, DragDropTreeView.dropaction.before);
                        }
                        else if ((CanDropInside & TargetNode.Bounds.Bottom - TargetPoint.Y < 3) | (!CanDropInside & TargetPoint.Y > TargetNode.Bounds.Top + TargetNode.Bounds.Height / 2.0))
                        {
                            drgevent.Effect = (Control.ModifierKeys & (Keys.Shift | Keys.Control)) != 0 ? DragDropEffects.Copy : DragDropEffects.Move;
                            this.SetDropTarget((IDragDropNode)TargetNode, DragDropTreeView.dropaction.after);
                        }
                    }
                }
                // Inside is chosen only when no sibling zone matched.
                if (this.DropTarget == null & CanDropInside)
                {
                    drgevent.Effect = (Control.ModifierKeys & (Keys.Shift | Keys.Control)) != 0 ? DragDropEffects.Copy : DragDropEffects.Move;
                    this.SetDropTarget((IDragDropNode)TargetNode, DragDropTreeView.dropaction.inside);
                }
            }
        }

        
        protected override void OnItemDrag(ItemDragEventArgs e)
        {
            base.OnItemDrag(e);
            if (e.Item is IDragSource)
            {
                m_dragsource = (IDragSource)e.Item;
                SelectedNode = (TreeNode)e.Item;
                IDataObject dragdata = m_dragsource.CreateDragData();
                if (dragdata != null)
                {
                    // DoDragDrop blocks until the drag ends, so any OnDragDrop, in this tree or
                    // another, runs before the lines below.
                    DragDropEffects result = this.DoDragDrop(dragdata, m_dragsource.GetAllowedEffects());
                    if (this.DropTarget != null)
                    {
                        this.SetDropTarget(null, DragDropTreeView.dropaction.none);
                    }
                    else if (result == DragDropEffects.Move & m_dragsource != null)
                    {
                        m_dragsource.DeleteSource();
                    }
                }
            }
            // Reset so the next drag starts with no source.
            m_dragsource = null;
        }
        public void ParentInsertChildAfter(DropData drop)
        {
            // PrepareMove runs before IndexOf, so if the dragged node sat in the same collection,
            // its removal has already shifted the indices; for an anchor at index 2, after inserts
            // at 3.
            this.PrepareMove(drop);
            int Index = this.Nodes.IndexOf((TreeNode)drop.oldchild);
            if ((Index >= 0))
            {
                this.Nodes.Insert(Index + 1, (TreeNode)drop.element);
            }
        }
        public void ParentInsertChildBefore(DropData drop)
        {
            this.PrepareMove(drop);
            int Index = this.Nodes.IndexOf((TreeNode)drop.oldchild);
            if ((Index >= 0))
            {
                // Inserting at the anchor's index pushes the anchor down one place.
                this.Nodes.Insert(Index, (TreeNode)drop.element);
            }
        }
        /// <summary>
        /// Detaches the dragged node from wherever it sits, from its parent node or from the tree
        /// root, and marks the source as gone so it is not deleted a second time. A copy leaves the
        /// node in place and hands on a clone of it instead.
        /// </summary>
        protected void PrepareMove(DropData drop)
        {
            TreeNode element = ((TreeNode)drop.element);
            // A copy leaves the original in place and SourceDeleted false.
            if (drop.dragdropeffect == DragDropEffects.Copy && element != null)
                drop.element = (IDragData)element.Clone();
            else if (!drop.SourceDeleted && element != null)
            {
                if ((element.Parent != null))
                {
                    element.Parent.Nodes.Remove(element);
                }
                else if ((element.TreeView != null))
                {
                    element.TreeView.Nodes.Remove(element);
                }
                else
                {
                    Debug.Assert(false);
                }
                drop.SourceDeleted = true;
            }
        }

        
        
        protected void SetDropTarget(IDragDropNode Value, DragDropTreeView.dropaction action)
        {
            // The previous target's colour is reset, and both its bounds and the whole control are
            // repainted so that the old line or highlight goes away.
            if (m_droptarget != null)
            {
                m_droptarget.DTBackColor = Color.Transparent;
                m_dropaction = DragDropTreeView.dropaction.none;
                Invalidate(m_droptarget.DTBounds);
                Invalidate();
                m_droptarget = null;
            }
            if (Value != null)
            {
                m_droptarget = Value;
                if (action == DragDropTreeView.dropaction.inside)
                {
                    // Only inside drops recolour the target; before and after are shown by the
                    // line drawn in WndProc.
                    Value.DTBackColor = Color.LightBlue;
                }
                m_dropaction = action; Debug.Assert(!(action == DragDropTreeView.dropaction.none));
                Invalidate(m_droptarget.DTBounds);
                Invalidate();
            }
        }
        protected override void WndProc(ref Message m)
        {
            base.WndProc(ref m);
            // Custom-draw handling runs only while a drag has a target; otherwise the default
            // result from base.WndProc stands.
            if (this.DropTarget != null && m.Msg == 8270)
            {
                if (((NMHDR)(Marshal.PtrToStructure(m.LParam, typeof(NMHDR)))).code == -12)
                {
                    NMCUSTOMDRAWINFO nmcustomdraw = (NMCUSTOMDRAWINFO)(Marshal.PtrToStructure(m.LParam, typeof(NMCUSTOMDRAWINFO)));
                    // Only the low 16 bits of the draw stage are compared with the stage
                    // constants.
                    switch (nmcustomdraw.dwdrawstage & 65535)
                    {
                        case NMCUSTOMDRAWINFO.CDDS_PREPAINT:
                            // The pre-paint stage answers with these flags and returns before the
                            // default result below is set.
                            m.Result = new IntPtr(16 | 32);
                            return;
                        case NMCUSTOMDRAWINFO.CDDS_POSTPAINT:
                            // The post-paint stage draws on the notification's device context,
                            // over the finished control, a 2-px dark blue line along the top of
                            // the target for before or along its bottom for after.
                            Graphics g = Graphics.FromHdc(nmcustomdraw.hdc);
                            Rectangle r = this.DropTarget.DTBounds;
                            g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias;
                            Pen p = new Pen(Color.DarkBlue, 2F);
                            p.StartCap = System.Drawing.Drawing2D.LineCap.Round;
                            p.EndCap = System.Drawing.Drawing2D.LineCap.Triangle;
                            if ((this.CurrentAction == DragDropTreeView.dropaction.before))
                            {
                                g.DrawLine(p, r.Left, r.Top + 1, r.Right, r.Top + 1);
                            }
                            if ((this.CurrentAction == DragDropTreeView.dropaction.after))
                            {
                                g.DrawLine(p, r.Left, r.Bottom - 1, r.Right, r.Bottom - 1);
                            }
                            p.Dispose();
                            g.Dispose();
                            m.Result = new IntPtr(0);
                            return;
                    }
                    //in allen anderen Fällen wollen wir Systemstandart verwenden
                    m.Result = (IntPtr)(0);
                }
            }
        }
        
        protected dropaction CurrentAction
        {
            get { return m_dropaction; }
        }
        protected IDragDropNode DropTarget
        {
            get { return m_droptarget; }
        }

        /// <summary>
        /// As a drop node, the tree lends its own background colour for the highlight and its
        /// client area for invalidation.
        /// </summary>
        public Color DTBackColor
        {
            get { return BackColor; }
            set { BackColor = value; }
        }
        public Rectangle DTBounds
        {
            get { return ClientRectangle; }
        }
    }
    /// <summary>
    /// Carries one drop from OnDragDrop to the receiving node: the element, the anchor sibling, the
    /// effect, and the SourceDeleted flag that PrepareMove sets and OnDragDrop reads.
    /// </summary>
    public class DropData
    {
        public IDragData element;
        public object oldchild;
        public bool SourceDeleted;
        public DragDropEffects dragdropeffect;

        public DropData(IDragData element, DragDropEffects dragdropeffect, object oldchild = null)
        {
            this.element = element;
            SourceDeleted = false;
            this.dragdropeffect = dragdropeffect;
            this.oldchild = oldchild;
        }
    }
}
