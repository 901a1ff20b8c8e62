/*
 * Declares a selector that holds the current navigation target and raises tree-view select events
 * and a load event.
 */
using System;
using System.Windows.Forms;
using HistNav;
namespace Evdavik.Commands
{
    public interface INodeSelector
    {
        INavigateTarget Current { get; set; }
        event TreeViewEventHandler AfterSelect;
        event TreeViewCancelEventHandler BeforeSelect;
        event EventHandler Load;
    }
}
