using System.Windows.Forms;

namespace Evdavik.Commands
{
    /// <summary>
    /// Client of DropDownFilter: the column to filter on above the text to look for.
    /// </summary>
    public class FilterControl : UserControl
    {
        public ComboBox columnsBox;
        public TextBox filterBox;

        public FilterControl()
        {
            columnsBox = new ComboBox();
            columnsBox.DropDownStyle = ComboBoxStyle.DropDownList;
            columnsBox.Dock = DockStyle.Top;
            filterBox = new TextBox();
            filterBox.Dock = DockStyle.Top;

            // Docked controls are laid out from the last added, so the column box comes first.
            Controls.Add(filterBox);
            Controls.Add(columnsBox);
            Size = new System.Drawing.Size(160, 44);
        }

        /// <summary>
        /// The drop-down that hosts this control takes its preferred size, which is the size set.
        /// </summary>
        public override System.Drawing.Size GetPreferredSize(System.Drawing.Size proposedSize)
        {
            return Size;
        }
    }
}
