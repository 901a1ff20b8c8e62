/*
 * Opens a file path or URL string with the program the system associates with it, either on demand
 * or when a LinkLabel, MenuItem or ToolStripMenuItem is clicked. Each constructor stores the link
 * and subscribes OnClick to the control's Click event. The control's event therefore keeps the
 * handler alive without the caller holding a reference.
 */
using System;
using System.IO;
using System.Diagnostics;

namespace Evdavik.BaseCtrl
{
    /// <summary>
    ///     manages document links on controls like Toolstrips
    /// </summary>
    /// <remarks>
    ///     extends between string and made Process with associated libraries
    /// </remarks>
    public class DocumentLinkItemHandler
    {
        protected string link;

        public DocumentLinkItemHandler(System.Windows.Forms.LinkLabel label, string link)
        {
            this.link = link;
            label.Click += this.OnClick;
        }

        public DocumentLinkItemHandler(System.Windows.Forms.MenuItem menuitem, string link)
        {
            this.link = link;
            menuitem.Click += OnClick;
        }

        public DocumentLinkItemHandler(System.Windows.Forms.ToolStripMenuItem menuitem, string link)
        {
            this.link = link;
            menuitem.Click += OnClick;
        }


        public void OnClick(object sender, System.EventArgs e)
        {
            OpenDocument(link);
        }

        ///<summary>opens a document for a custom default outside program</summary>
        public static void OpenDocument(string link)
        {
            try
            {
                Process p = new Process();
                p.EnableRaisingEvents = false;
             
                // & does not short-circuit, so both tests always run. A link like docs\a.pdf
                // becomes <executable directory>\docs\a.pdf, while rooted paths and strings
                // containing :// pass unchanged.
                if (!Path.IsPathRooted(link) & link.IndexOf("://") < 0)
                {
                    // try override for relative paths
                    link = Path.Combine(Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath),link);
                }

                p.StartInfo.FileName = link;
                p.Start();
            }
            catch (Exception ex)
            {
                // Failures, including a null link or a file that cannot be started, are reported
                // by passing the exception message to Message.Box instead of propagating.
                Message.Box(ex.Message, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
            }
        }
    }
}
