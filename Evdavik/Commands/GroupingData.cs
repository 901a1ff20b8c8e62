/*
 * Pairs a display label with a content string; ToString returns the label, while Content carries
 * the value.
 */
using System;

namespace Evdavik.Commands
{
    public class GroupingData
    {
        protected String m_label;
        private string m_content;

        public GroupingData(String label, string content)
        {
            m_label = label;
            m_content = content;
         }

        public override string ToString()
        {
            return m_label;
        }

        public string Content
        {
		    get { return m_content; }
        }
    }
}
