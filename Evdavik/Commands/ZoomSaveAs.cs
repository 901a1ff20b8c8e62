/*
 * A fixed-size modal dialog with a label, the text box NameBox, and OK and Cancel buttons that
 * close it through their DialogResult. Enter and Escape press them through AcceptButton and
 * CancelButton. NameBox is public, so its text stays reachable after ShowDialog returns. The
 * entered text is not checked here, so OK can come back with an empty name.
 */
using System.Windows.Forms;

namespace Evdavik.Commands
{
    /// <summary>
    /// Asks for the name under which ZoomAgent saves the current view area.
    /// </summary>
    public class ZoomSaveAs : Form
    {
        public TextBox NameBox;

        public ZoomSaveAs()
        {
            Label label = new Label();
            label.Text = "Name der Ansicht:";
            label.SetBounds(12, 12, 200, 16);
            NameBox = new TextBox();
            NameBox.SetBounds(12, 32, 260, 20);

            Button ok = new Button();
            ok.Text = "OK";
            ok.DialogResult = DialogResult.OK;
            ok.SetBounds(116, 64, 75, 23);
            Button cancel = new Button();
            cancel.Text = "Abbrechen";
            cancel.DialogResult = DialogResult.Cancel;
            cancel.SetBounds(197, 64, 75, 23);

            Controls.AddRange(new Control[] { label, NameBox, ok, cancel });
            AcceptButton = ok;
            CancelButton = cancel;
            Text = "Ansicht speichern";
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterParent;
            ClientSize = new System.Drawing.Size(284, 99);
        }
    }
}
