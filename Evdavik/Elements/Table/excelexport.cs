using System.Data;
using System.Drawing;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace Evdavik.Elements.Table
{
    /// <summary>
    /// Writes tables into a new Excel workbook, late bound; further tables go below the first one.
    /// </summary>
    public class excelexport
    {
        public class ExportInfo
        {
            public object Application;
            public object Sheet;
            /// <summary>
            /// The next free row (1-based).
            /// </summary>
            public int Row = 1;
        }

        public static ExportInfo ExportTable(Graphics g, DataTable table)
        {
            return ExportTable(null, g, table);
        }

        /// <summary>
        /// With info null a new workbook is started. Captions go in one row, then the rows; an
        /// empty row separates the tables.
        /// </summary>
        public static ExportInfo ExportTable(ExportInfo info, Graphics g, DataTable table)
        {
            if (info == null)
            {
                info = new ExportInfo();
                info.Application = Interaction.CreateObject("Excel.Application", "");
                object books = NewLateBinding.LateGet(info.Application, null, "Workbooks", new object[0], null, null, null);
                NewLateBinding.LateCall(books, null, "Add", new object[0], null, null, null, true);
                info.Sheet = NewLateBinding.LateGet(info.Application, null, "ActiveSheet", new object[0], null, null, null);
            }
            else
                info.Row++;
            for (int c = 0; c < table.Columns.Count; c++)
                SetCell(info, info.Row, c + 1, table.Columns[c].Caption);
            foreach (DataRow row in table.Rows)
            {
                info.Row++;
                for (int c = 0; c < table.Columns.Count; c++)
                    SetCell(info, info.Row, c + 1, row[c]);
            }
            info.Row++;
            NewLateBinding.LateSet(info.Application, null, "Visible", new object[] { true }, null, null);
            return info;
        }

        private static void SetCell(ExportInfo info, int r, int c, object value)
        {
            object cell = NewLateBinding.LateGet(info.Sheet, null, "Cells", new object[] { r, c }, null, null, null);
            NewLateBinding.LateSet(cell, null, "Value", new object[] { value }, null, null);
        }
    }
}
