/*
 * Base for controls that pop up in a tool strip drop-down. SetButton must run first. It gives the
 * tool item a new ToolStripDropDown, calls CreateClient so a subclass can build its control, hosts
 * that control without margin or padding, and raises the tool's opening and closed events again as
 * this object's own, with itself as sender.
 */
using System;
using System.Windows.Forms;

namespace Evdavik.Commands
{
    public class DropDownControl
    {
        protected ToolStripDropDownItem m_tool;
        protected ToolStripDropDown m_drop;
        protected Control m_client;

        public void SetButton(ToolStripDropDownItem tool)
        {
            SetButton(tool, null);
        }

        public virtual void SetButton(ToolStripDropDownItem tool, Control client)
        {
            m_drop = new ToolStripDropDown();

            m_tool = tool;
            m_tool.DropDown = m_drop;
            m_tool.DropDown.Padding = Padding.Empty;
            m_tool.AutoToolTip = false;

            // The base CreateClient keeps this control; a subclass override replaces it with its
            // own.
            m_client = client;

            CreateClient();

            // Runs after CreateClient, so the hosted control is the one the subclass built.
            ToolStripControlHost host = new ToolStripControlHost(m_client);
            host.Margin = Padding.Empty;

            m_tool.DropDownItems.Add(host);

            m_tool.DropDownOpening += new EventHandler(OnDropDownOpening);
            m_tool.DropDownClosed += new EventHandler(OnDropDownClosed);
        }

        protected virtual void CreateClient()
        {
        }

        public event EventHandler DropDownOpening;
        protected virtual void OnDropDownOpening(object sender, EventArgs e)
        {
            if (DropDownOpening != null)
                DropDownOpening(this, e);
        }

        public event EventHandler DropDownClosed;
        protected virtual void OnDropDownClosed(object sender, EventArgs e)
        {
            if (DropDownClosed != null)
                DropDownClosed(this, e);
        }
    }
}
