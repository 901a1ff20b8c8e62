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
        /// Set by the host application. While it is null, link clicks do nothing.
        /// </summary>
        public static OpenLinkDelegate OpenLink;
        public delegate void OpenLinkDelegate(string link);

        public void OnClick(object sender, EventArgs e)
        {
            if (OpenLink != null)
                OpenLink(link);
        }
    }
}
