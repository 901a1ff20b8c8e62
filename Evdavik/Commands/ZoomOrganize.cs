/*
 * Shows the names it is given in a list, lets the selected entry move up or down one place or be
 * removed, and writes the current order back into names after each such change. names must be set
 * before the form loads, since OnLoad copies it into the list once. OK and Cancel close the form
 * through their DialogResult, and names already holds the edits either way.
 */
using System;
using System.Windows.Forms;

namespace Evdavik.Commands
{
    /// <summary>
    /// Lets the user reorder and delete the names of the saved view areas. names holds them
    /// in their new order after every change; ZoomAgent reads it when the dialog closes with OK.
    /// </summary>
    public class ZoomOrganize : Form
    {
        public string[] names;

        private ListBox m_list;

        public ZoomOrganize()
        {
            m_list = new ListBox();
            // With IntegralHeight on, the list box would round its height to whole rows instead of
            // keeping the 150 pixels set below.
            m_list.IntegralHeight = false;
            m_list.SetBounds(12, 12, 180, 150);

            Button up = new Button();
            up.Text = "Nach oben";
            up.SetBounds(200, 12, 90, 23);
            up.Click += delegate { MoveItem(-1); };
            Button down = new Button();
            down.Text = "Nach unten";
            down.SetBounds(200, 41, 90, 23);
            down.Click += delegate { MoveItem(1); };
            Button delete = new Button();
            delete.Text = "Löschen";
            delete.SetBounds(200, 70, 90, 23);
            delete.Click += OnDelete;

            Button ok = new Button();
            ok.Text = "OK";
            ok.DialogResult = DialogResult.OK;
            ok.SetBounds(134, 172, 75, 23);
            Button cancel = new Button();
            cancel.Text = "Abbrechen";
            cancel.DialogResult = DialogResult.Cancel;
            cancel.SetBounds(215, 172, 75, 23);

            Controls.AddRange(new Control[] { m_list, up, down, delete, ok, cancel });
            AcceptButton = ok;
            CancelButton = cancel;
            Text = "Ansichten verwalten";
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterParent;
            ClientSize = new System.Drawing.Size(302, 207);
        }

        protected override void OnLoad(EventArgs e)
        {
            base.OnLoad(e);
            if (names != null)
                m_list.Items.AddRange(names);
        }

        private void MoveItem(int step)
        {
            int i = m_list.SelectedIndex;
            // Nothing selected, moving the first entry up or moving the last entry down all return
            // before Store. For example, with three entries, i = 2 and step 1 give 3, which is not
            // below Count.
            if (i < 0 || i + step < 0 || i + step >= m_list.Items.Count)
                return;
            object item = m_list.Items[i];
            m_list.Items.RemoveAt(i);
            m_list.Items.Insert(i + step, item);
            // Reselecting the moved entry lets repeated clicks keep moving the same one.
            m_list.SelectedIndex = i + step;
            Store();
        }

        private void OnDelete(object sender, EventArgs e)
        {
            if (m_list.SelectedIndex >= 0)
                m_list.Items.RemoveAt(m_list.SelectedIndex);
            // Store also runs when nothing was selected and then just copies the unchanged list.
            Store();
        }

        private void Store()
        {
            names = new string[m_list.Items.Count];
            m_list.Items.CopyTo(names, 0);
        }
    }
}
