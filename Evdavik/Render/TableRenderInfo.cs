using System.Data;
using System.Text;

namespace Evdavik.Render
{
    /// <summary>
    /// One table of a page, as printed, exported and copied.
    /// </summary>
    public class TableRenderInfo
    {
        private DataTable m_table;

        public TableRenderInfo(DataTable table)
        {
            m_table = table;
        }

        public DataTable GetTable()
        {
            return m_table;
        }

        /// <summary>
        /// Column captions and rows, tab-separated, one line each.
        /// </summary>
        public static void AppendText(StringBuilder sb, DataTable table)
        {
            string[] cells = new string[table.Columns.Count];
            for (int c = 0; c < cells.Length; c++)
                cells[c] = table.Columns[c].Caption;
            sb.Append(string.Join("\t", cells)).Append("\r\n");
            foreach (DataRow row in table.Rows)
            {
                for (int c = 0; c < cells.Length; c++)
                    cells[c] = row[c].ToString();
                sb.Append(string.Join("\t", cells)).Append("\r\n");
            }
        }
    }
}
