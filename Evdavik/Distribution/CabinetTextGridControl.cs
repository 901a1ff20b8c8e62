/*
 * The editing control of a CabinetColumn cell. The cell's value arrives through EditedValue as a
 * CabinetOrDouble, and Commit writes the typed text back into that same object: into the held
 * Cabinet as a fixed value, or into its plain number. Reading EditedValue commits first. A
 * drop-down request is kept until the control has a handle and is visible, and then fires once.
 * Typing and changes from the Cabinet's PropertyChanged both mark the grid's current cell dirty
 * through NotifyDirty.
 */
using System;
using System.Globalization;
using System.Windows.Forms;

namespace Evdavik.Distribution
{
    /// <summary>
    /// Eingabefeld der CabinetColumn. Die Zelle hält einen Cabinet oder eine Zahl; der
    /// formatierte Wert, den die Zelle zurückliest, ist ein CabinetOrDouble.
    /// </summary>
    public class CabinetTextGridControl : CabinetTextControl, IDataGridViewEditingControl
    {
        /// <summary>
        /// The object handed in by the cell; Commit changes it in place, and
        /// GetEditingControlFormattedValue returns it to the cell's ParseFormattedValue.
        /// </summary>
        private CabinetOrDouble m_edited;
        /// <summary>
        /// A pending drop-down request; DropIfRequested clears it only when it actually fires.
        /// </summary>
        private bool m_drop;

        public CabinetTextGridControl()
        {
            _TextBox.BorderStyle = BorderStyle.None;
            // Text set while Modified is false, as after ShowText, does not mark the cell dirty.
            _TextBox.TextChanged += delegate { if (_TextBox.Modified) NotifyDirty(); };
        }

        /// <summary>
        /// Die Zellwerte; ein Cabinet wird an Ort und Stelle bearbeitet, nur er hat ein Drop-down.
        /// </summary>
        public CabinetOrDouble EditedValue
        {
            get
            {
                // Pending typed text is committed before the value is handed out, so the grid gets
                // the number just typed.
                Commit();
                return m_edited;
            }
            set
            {
                // Unsubscribes the previous Cabinet, so it no longer marks this control dirty once
                // another value is edited.
                if (m_edited != null && m_edited.CabinetValue != null)
                    m_edited.CabinetValue.PropertyChanged -= Cabinet_PropertyChanged;
                m_edited = value;
                // The value must not be null, because its CabinetValue is read without a check.
                if (value.CabinetValue != null)
                {
                    Cabinet = value.CabinetValue;
                    // SingleValue hides the button for a plain number, so a Cabinet value has to
                    // show it again.
                    _CheckBox.Visible = true;
                    value.CabinetValue.PropertyChanged += Cabinet_PropertyChanged;
                }
                else
                    SingleValue = value.DoubleValue;
                // A freshly loaded value does not count as a change.
                EditingControlValueChanged = false;
                ShowText();
            }
        }

        void Cabinet_PropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
        {
            NotifyDirty();
        }

        private void NotifyDirty()
        {
            EditingControlValueChanged = true;
            // With no grid from either source, only the flag is set.
            DataGridView grid = EditingControlDataGridView ?? Parent as DataGridView;
            if (grid != null) grid.NotifyCurrentCellDirty(true);
        }

        /// <summary>
        /// Öffnet gleich das Drop-down, oder beim nächsten Anzeigen.
        /// </summary>
        public void DropImmediatly(bool drop)
        {
            m_drop = drop;
            DropIfRequested();
        }

        private void DropIfRequested()
        {
            // BeginInvoke needs a handle; until there is one, the request waits for
            // OnVisibleChanged or PrepareEditingControlForEdit.
            if (m_drop && IsHandleCreated && Visible)
            {
                m_drop = false;
                BeginInvoke((MethodInvoker)delegate
                {
                    // Checked again when the delegate runs, because the value may have become a
                    // plain number by then; checking the box opens the drop-down.
                    if (Cabinet != null) _CheckBox.CheckState = CheckState.Checked;
                });
            }
        }

        protected override void OnVisibleChanged(EventArgs e)
        {
            base.OnVisibleChanged(e);
            DropIfRequested();
        }

        protected override void OnGotFocus(EventArgs e)
        {
            base.OnGotFocus(e);
            // Focus is forwarded so that keystrokes reach the inner text box.
            _TextBox.Focus();
        }

        protected override void ShowText()
        {
            if (m_edited != null && m_edited.CabinetValue == null)
            {
                // NaN shows as empty text; with no format, 1234.5 shows as "1234.5" under a
                // culture that uses "." as its decimal separator.
                _TextBox.Text = double.IsNaN(m_edited.DoubleValue) ? string.Empty :
                    Converter.NumberFormat != null ? Converter.NumberFormat.format(m_edited.DoubleValue, teldarel.common.NumberFormatFlag.NF_WITHOUT_UNIT)
                    : m_edited.DoubleValue.ToString(CultureInfo.CurrentCulture);
                _TextBox.Modified = false;
            }
            else
                base.ShowText();
        }

        /// <summary>
        /// Übernimmt den eingetippten Text: in den Cabinet als festen Wert, sonst als Zahl.
        /// </summary>
        private void Commit()
        {
            // Unparsable text leaves the old value, and ShowText then restores its text: typing
            // "abc" over 3 keeps 3.
            if (m_edited == null || !_TextBox.Modified) return;
            if (m_edited.CabinetValue != null)
                Converter.ConvertFromTo(null, null, _TextBox.Text, m_edited.CabinetValue);
            else
            {
                double d;
                bool ok = Converter.NumberFormat != null ? Converter.NumberFormat.TryParse(_TextBox.Text, out d)
                    : double.TryParse(_TextBox.Text, NumberStyles.Float | NumberStyles.AllowThousands, CultureInfo.CurrentCulture, out d);
                if (ok) m_edited.DoubleValue = d;
            }
            ShowText();
        }

        protected override void _TextBox_Validated(object sender, EventArgs e)
        {
            // Replaces the base handler, because Commit covers a plain number as well as a
            // Cabinet.
            Commit();
        }

        #region IDataGridViewEditingControl

        public DataGridView EditingControlDataGridView { get; set; }

        /// <summary>
        /// Der Wert kommt über EditedValue; der gesetzte formatierte Text wird nicht gelesen.
        /// </summary>
        public object EditingControlFormattedValue
        {
            get { return GetEditingControlFormattedValue(DataGridViewDataErrorContexts.Formatting); }
            set { }
        }

        public int EditingControlRowIndex { get; set; }

        public bool EditingControlValueChanged { get; set; }

        public Cursor EditingPanelCursor
        {
            get { return Cursors.IBeam; }
        }

        public bool RepositionEditingControlOnValueChange
        {
            get { return false; }
        }

        public void ApplyCellStyleToEditingControl(DataGridViewCellStyle dataGridViewCellStyle)
        {
            Font = dataGridViewCellStyle.Font;
            _TextBox.Font = dataGridViewCellStyle.Font;
            BackColor = dataGridViewCellStyle.BackColor;
            _TextBox.BackColor = dataGridViewCellStyle.BackColor;
            _TextBox.ForeColor = dataGridViewCellStyle.ForeColor;
        }

        public bool EditingControlWantsInputKey(Keys keyData, bool dataGridViewWantsInputKey)
        {
            switch (keyData & Keys.KeyCode)
            {
                case Keys.Left:
                case Keys.Right:
                case Keys.Home:
                case Keys.End:
                case Keys.Delete:
                    // The text box keeps these keys for moving the caret and deleting.
                    return true;
                default:
                    // Any other key goes to the grid whenever the grid wants it, so Up and Down,
                    // for example, can leave the cell.
                    return !dataGridViewWantsInputKey;
            }
        }

        public object GetEditingControlFormattedValue(DataGridViewDataErrorContexts context)
        {
            return EditedValue;
        }

        public void PrepareEditingControlForEdit(bool selectAll)
        {
            if (selectAll) _TextBox.SelectAll();
            // Opens a drop-down that was requested before the edit began.
            DropIfRequested();
        }

        #endregion
    }
}
