using System.Windows.Forms;

namespace Evdavik.Render
{
    /// <summary>
    /// A page showing tables; tells the program when the focus moves to or from one of its
    /// controls, so that the commands follow the selected table.
    /// </summary>
    public class RenderedForm : UserControl
    {
        public delegate void SelectionChangedHandler(RenderedForm sender);
        public static event SelectionChangedHandler SelectionChanged;

        protected override void OnControlAdded(ControlEventArgs e)
        {
            base.OnControlAdded(e);
            e.Control.Enter += OnChildSelection;
            e.Control.Leave += OnChildSelection;
        }

        private void OnChildSelection(object sender, System.EventArgs e)
        {
            if (SelectionChanged != null)
                SelectionChanged(this);
        }
    }
}
