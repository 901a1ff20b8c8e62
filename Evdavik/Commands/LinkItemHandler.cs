using System;

namespace Evdavik.Commands
{
    /**
     * This handles clicks by opening a web link for the clicking tool item.
     */
    public class LinkItemHandler
    {
        protected string link;

        public LinkItemHandler(string link)
        {
            this.link = link;
        }

        /// <summary>
        /// Opens the link in its associated program; the host application may replace it.
        /// </summary>
        public static OpenLinkDelegate OpenLink = Evdavik.BaseCtrl.DocumentLinkItemHandler.OpenDocument;
        public delegate void OpenLinkDelegate(string link);

        public void OnClick(object sender, EventArgs e)
        {
            if (OpenLink != null)
                OpenLink(link);
        }
    }
}
