using System;
using System.Drawing;
using System.Windows.Forms;
using teldarel.common;

namespace Evdavik.Distribution
{
    /// <summary>
    /// Eingabefeld für einen Cabinet: eine eingetippte Zahl macht ihn zum festen Wert, das
    /// Drop-down wählt und bearbeitet eine Verteilung. Der Cabinet wird an Ort und Stelle geändert.
    /// </summary>
    public class CabinetTextControl : CabinetDropableControl
    {
        internal TextBox _TextBox;
        private NumberFormatCluster m_nfc;

        public CabinetTextControl()
        {
            _TextBox = new TextBox();
            _TextBox.Location = new Point(0, 0);
            _TextBox.Width = Width - 16;
            _TextBox.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            _TextBox.TextAlign = HorizontalAlignment.Right;
            _TextBox.Validated += new EventHandler(_TextBox_Validated);
            Controls.Add(_TextBox);
            ValueModified += delegate { ShowText(); };
            ShowText();
        }

        protected override Size DefaultSize
        {
            get { return new Size(100, 20); }
        }

        /// <summary>
        /// Zahlenformate für die Anzeige des festen Wertes und für das Drop-down; ohne sie gilt
        /// das Zahlenformat der Kultur.
        /// </summary>
        public NumberFormatCluster NFC
        {
            get { return m_nfc; }
            set
            {
                m_nfc = value;
                ShowText();
            }
        }

        protected CabinetConverter Converter
        {
            get { return new CabinetConverter() { NumberFormat = m_nfc == null ? null : m_nfc["currency"] }; }
        }

        /// <summary>
        /// Ein fester Wert erscheint als Zahl, eine andere Verteilung mit ihrem Namen.
        /// </summary>
        protected virtual void ShowText()
        {
            if (_TextBox == null) return;
            _TextBox.Text = Cabinet == null ? string.Empty : Converter.ConvertToString(Cabinet);
            _TextBox.Modified = false;
        }

        /// <summary>
        /// Der Cabinet meldet Änderungen aus dem Drop-down mit Invalidate; der Text folgt, solange
        /// er nicht gerade bearbeitet wird.
        /// </summary>
        protected override void OnInvalidated(InvalidateEventArgs e)
        {
            base.OnInvalidated(e);
            if (_TextBox != null && !_TextBox.Modified) ShowText();
        }

        protected virtual void _TextBox_Validated(object sender, EventArgs e)
        {
            if (Cabinet != null && _TextBox.Modified)
                Converter.ConvertFromTo(null, null, _TextBox.Text, Cabinet);
            ShowText();
        }
    }
}
