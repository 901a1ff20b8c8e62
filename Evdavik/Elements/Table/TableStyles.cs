using System.Drawing;

namespace Evdavik.Elements.Table
{
    /// <summary>
    /// Look of the cells (Regular) and of the column captions (Title) of every TableView.
    /// </summary>
    public class TableStyle
    {
        public float fontsize = 8.25f;
        public bool bold;
        public int TopPadding;
        public int BottomPadding;
        public ContentAlignment align = ContentAlignment.MiddleLeft;
    }

    public static class TableStyles
    {
        public static TableStyle Regular = new TableStyle();
        public static TableStyle Title = new TableStyle { bold = true };
    }
}
