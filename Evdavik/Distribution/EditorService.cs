/*
 * Gives a UITypeEditor both a service provider and a drop-down host attached to one owner control.
 * DropDownControl puts the editor's control on a borderless form below the owner. It then pumps
 * messages until that form is hidden by Esc, Enter, deactivation or CloseDropDown. Pending input
 * is then validated, and the control is handed back undisposed. Focus returns to the owner.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Windows.Forms.Design;

namespace Evdavik.Distribution
{
    /// <summary>
    /// Zeigt das Eingabefeld eines UITypeEditors als Drop-down unter seinem Besitzer. DropDownControl
    /// kehrt erst zurück, wenn das Drop-down geschlossen ist (Klick daneben, Enter, Esc oder
    /// CloseDropDown).
    /// </summary>
    public class EditorService : IServiceProvider, IWindowsFormsEditorService
    {
        private Control m_owner;
        private Form m_dropdown;

        public EditorService(Control owner)
        {
            m_owner = owner;
        }

        public object GetService(Type serviceType)
        {
            // The service is itself the editor service.
            if (serviceType == typeof(IWindowsFormsEditorService)) return this;
            // Number formats are offered only when the owner is a CabinetTextControl. Otherwise
            // the editor gets null.
            if (serviceType == typeof(teldarel.common.NumberFormatCluster) && m_owner is CabinetTextControl)
                return ((CabinetTextControl)m_owner).NFC;
            return null;
        }

        void IWindowsFormsEditorService.CloseDropDown()
        {
            // Hiding the form ends the wait loop in DropDownControl.
            if (m_dropdown != null) m_dropdown.Hide();
        }

        void IWindowsFormsEditorService.DropDownControl(Control control)
        {
            Form dropdown = new Form();
            dropdown.FormBorderStyle = FormBorderStyle.None;
            dropdown.ShowInTaskbar = false;
            dropdown.StartPosition = FormStartPosition.Manual;
            dropdown.KeyPreview = true;
            dropdown.AutoSize = true;
            dropdown.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            dropdown.BackColor = SystemColors.Window;
            dropdown.Padding = new Padding(1);
            control.Location = new Point(1, 1);
            dropdown.Controls.Add(control);
            // Places the form at the owner's lower-left corner, in screen coordinates.
            dropdown.Location = m_owner.PointToScreen(new Point(0, m_owner.Height));
            dropdown.KeyDown += delegate(object sender, KeyEventArgs e)
            {
                // Enter does not close the form while a Button has focus, so that button still
                // receives the key.
                if (e.KeyCode == Keys.Escape || (e.KeyCode == Keys.Enter && !(dropdown.ActiveControl is Button))) dropdown.Hide();
            };
            // Clicking outside deactivates the form and so closes it.
            dropdown.Deactivate += delegate { dropdown.Hide(); };
            m_dropdown = dropdown;
            try
            {
                dropdown.Show(m_owner.FindForm());
                // Keeps the UI responsive while blocking the caller. The 10 ms sleep keeps the
                // loop from spinning the CPU.
                while (dropdown.Visible)
                {
                    Application.DoEvents();
                    System.Threading.Thread.Sleep(10);
                }
            }
            finally
            {
                // Eingaben, die beim Schließen noch im Feld stehen, werden übernommen.
                dropdown.ValidateChildren();
                // Removes the control first, so disposing the form does not dispose the caller's
                // control.
                dropdown.Controls.Remove(control);
                m_dropdown = null;
                dropdown.Dispose();
                // Returns focus to the owner only if it can still take it, for example while it is
                // visible and enabled.
                if (m_owner.CanFocus) m_owner.Focus();
            }
        }

        DialogResult IWindowsFormsEditorService.ShowDialog(Form dialog)
        {
            return dialog.ShowDialog(m_owner);
        }
    }
}
