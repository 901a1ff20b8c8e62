/*
 * Turns a stored navigation ID back into a node by searching the whole tree depth-first for the
 * FormNode whose full path equals it. Nodes of other types are never matched, but their children
 * are still searched.
 */
using System.Windows.Forms;
using HistNav;

namespace Evdavik.Nodes
{
    /// <summary>
    /// Finds the FormNode of a stored NodeID name in the tree the TreeBuilder filled.
    /// </summary>
    public class NodeResolver : INodeResolver
    {
        public TreeView TreeView { get; set; }

        public INavigateTarget ResolveNode(string name)
        {
            if (TreeView == null)
                return null;
            return Find(TreeView.Nodes, name);
        }

        /// <summary>
        /// Pre-order, so the first match wins; null when there is none.
        /// </summary>
        internal static FormNode Find(TreeNodeCollection nodes, string name)
        {
            foreach (TreeNode n in nodes)
            {
                FormNode fn = n as FormNode;
                if (fn != null && fn.NodeUniqueID.name == name)
                    return fn;
                FormNode child = Find(n.Nodes, name);
                if (child != null)
                    return child;
            }
            return null;
        }
    }
}
