/*
 * Sets up a DataGridView that cannot be edited and has no row headers, sizes each column to its
 * cells, and binds a DataTable through the Table property.
 */
using System.Data;
using System.Drawing;
using System.Windows.Forms;

namespace Evdavik.Elements.Table
{
    /// <summary>
    /// Read-only grid showing a DataTable in the TableStyles; the area below the rows is painted
    /// with DefaultEmptyBackground.
    /// </summary>
    public class TableView : DataGridView
    {
        public static Brush DefaultEmptyBackground = Brushes.White;

        public TableView()
        {
            ReadOnly = true;
            AllowUserToAddRows = false;
            AllowUserToDeleteRows = false;
            RowHeadersVisible = false;
            AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells;
            // Only a SolidBrush has a single color to copy, so any other brush or null leaves the
            // control's default background.
            SolidBrush b = DefaultEmptyBackground as SolidBrush;
            if (b != null)
                BackgroundColor = b.Color;
            // Styles are copied only at construction, so later changes to TableStyles affect only
            // views built afterwards.
            ApplyStyle(DefaultCellStyle, TableStyles.Regular);
            ApplyStyle(ColumnHeadersDefaultCellStyle, TableStyles.Title);
        }

        private void ApplyStyle(DataGridViewCellStyle cs, TableStyle ts)
        {
            // The family comes from the control's Font, so Title yields e.g. 8.25 pt bold.
            cs.Font = new Font(Font.FontFamily, ts.fontsize, ts.bold ? FontStyle.Bold : FontStyle.Regular);
            cs.Padding = new Padding(0, ts.TopPadding, 0, ts.BottomPadding);
            // ContentAlignment and DataGridViewContentAlignment share their values.
            cs.Alignment = (DataGridViewContentAlignment)(int)ts.align;
        }

        public DataTable Table
        {
            // Null when DataSource is anything but a DataTable, such as a DataView.
            get { return DataSource as DataTable; }
            set { DataSource = value; }
        }
    }
}
