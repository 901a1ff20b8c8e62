/*
 * Provides a DataGridView column whose cells hold either a plain double or a Cabinet object, along
 * with a converter and a standalone drop-down control for Cabinet values. CabinetColumn pushes its
 * NumberFormatCluster into its CabinetCell template, and Clone copies it into each cell. Cells
 * format their values through the cluster's "currency" entry. When editing starts, a cell wraps
 * its raw value in a CabinetOrDouble and hands it to a CabinetTextGridControl, and
 * ParseFormattedValue turns that wrapper back into a Cabinet or a double. A click on the 18-pixel
 * strip at the right of a cell opens the editor with a request to drop down at once.
 * CabinetConverter turns strings or DBNull into a Cabinet and a Cabinet into text.
 */
using System;

using teldarel.common;
using System.Windows.Forms;
using System.ComponentModel;
using Evdavik.DynXML;
using System.Xml.Serialization;
using System.Drawing.Design;
using System.Drawing;
using Evdavik.Basics;
using Evdavik.BaseData;
using System.Diagnostics;
using System.Drawing.Drawing2D;


namespace Evdavik.Distribution
{
    /// <summary>
    /// Holds one cell value in one of two forms: a Cabinet, with DoubleValue set to NaN, or a
    /// number, with CabinetValue null. The first two constructors leave RowIndex at 0.
    /// </summary>
    public class CabinetOrDouble
    {
        double m_DoubleValue;

        public int RowIndex
        { get; private set; }

        public double DoubleValue
        {
            get { return m_DoubleValue; }
            set { m_DoubleValue = value; }
        }

        /// <summary>
        /// A public field; ParseFormattedValue tests it first, and when it is non-null it wins over
        /// DoubleValue.
        /// </summary>
        public Cabinet CabinetValue;

        public CabinetOrDouble( double value )
        {
            DoubleValue = value;
            CabinetValue = null;
        }

        public CabinetOrDouble( Cabinet value )
        {
            DoubleValue = double.NaN;
            CabinetValue = value;
        }


        /// <summary>
        /// Built from a cell's raw Value when editing starts. A Cabinet, a boxed double or an empty
        /// value is accepted, so a new row's "" gives DoubleValue 0.0. Any other type, such as a
        /// boxed int or a non-empty string, throws ArgumentException.
        /// </summary>
        public CabinetOrDouble( object value, int rowindex )
        {
            RowIndex = rowindex;
            if (value is Cabinet)
            {
                CabinetValue = value as Cabinet;
                DoubleValue = double.NaN;
            }
            // An empty cell starts at zero, as it is shown.
            else if (value is double || IsEmpty( value ))
            {
                CabinetValue = null;
                DoubleValue = value is double ? (double)value : 0.0;
            }
            else throw new ArgumentException( "not cabinet or double" );
        }

        /// <summary>
        /// An empty cell: a new row's empty string, null or DBNull; it is shown and edited as zero.
        /// </summary>
        public static bool IsEmpty( object value )
        {
            // Both sides of the comparison are typed string, so contents are compared. A
            // non-string yields null from the cast and fails, and a string of spaces does not
            // count as empty.
            return value == null || value is DBNull || value as string == string.Empty;
        }
    }

    public class CabinetCell : DataGridViewTextBoxCell
    {
        private NumberFormatCluster m_nfc;
        /// <summary>
        /// True while the drop-down button should be drawn pushed. It is cleared on mouse up, on a
        /// change of current cell, and right after BeginEdit returns.
        /// </summary>
        protected bool m_pressed;

        public NumberFormatCluster NFC
        {
            get { return m_nfc; }
            set
            {
                m_nfc = value;
            }
        }

        public CabinetCell()
            : base()
        {
        }

        /// <summary>
        /// The base clone is a fresh instance that does not carry m_nfc, so the field is copied
        /// here; otherwise cells made from the column template would format through the base class.
        /// </summary>
        public override object Clone()
        {
            object clone = base.Clone();
            (clone as CabinetCell).NFC = m_nfc;
            return clone;
        }

        /// <summary>
        /// Only the "currency" format is handled here; once it exists, any value other than a
        /// double, a Cabinet, an empty string, null or DBNull throws.
        /// </summary>
        protected override object GetFormattedValue( object value, int rowIndex, ref DataGridViewCellStyle cellStyle,
            TypeConverter valueTypeConverter, TypeConverter formattedValueTypeConverter, DataGridViewDataErrorContexts context )
        {
            // With no cluster, or no "currency" entry in it, the standard text box formatting
            // applies.
            if (m_nfc != null)
            {
                if (m_nfc["currency"] != null)
                {
                    currency format = m_nfc["currency"];
                    // The empty string is what DefaultNewRowValue gives, so a new row shows as
                    // zero; so does a null or DBNull value.
                    if (CabinetOrDouble.IsEmpty( value )) value = 0.0;
                    // For example, an empty new-row value becomes 0.0 and is passed through
                    // format.format like any other double.
                    if (value is double)
                        return format.format((double)value);
                    if (value is Cabinet)
                    {
                        // A Cabinet is turned into text by CabinetConverter with the same format:
                        // its fixed value without unit, or its Picked text.
                        return new CabinetConverter() { NumberFormat = format }.ConvertToString(value);
                    }
                    throw new InvalidOperationException();
                }
            }
            return base.GetFormattedValue( value, rowIndex,  ref cellStyle,
                valueTypeConverter,  formattedValueTypeConverter,  context );
        }

        /// <summary>
        /// Carries a drop request from OnMouseDown to the next InitializeEditingControl, which
        /// passes it on and clears it so later edits start closed.
        /// </summary>
        bool m_DropImmediatly = false;
        public override void InitializeEditingControl( int rowIndex, object initialFormattedValue, DataGridViewCellStyle dataGridViewCellStyle )
        {
            // Mono's text box cell swaps in its own text box here, so its base is skipped there.
            if (Type.GetType( "Mono.Runtime" ) == null) base.InitializeEditingControl( rowIndex, initialFormattedValue, dataGridViewCellStyle );
            // EditType names CabinetTextGridControl, so this is the control type the grid created
            // for this cell.
            CabinetTextGridControl ctrl = this.DataGridView.EditingControl as CabinetTextGridControl;
            ctrl.NFC = m_nfc;
            ctrl.DropImmediatly( m_DropImmediatly );
            m_DropImmediatly = false;
            // The cell's raw Value is wrapped here, so a stored value of any type other than
            // double, Cabinet or empty makes this constructor throw.
            ctrl.EditedValue = new CabinetOrDouble( Value, rowIndex );
            // Removed first, so a cell edited again keeps a single handler.
            this.DataGridView.CurrentCellChanged -= new EventHandler( DataGridView_CurrentCellChanged );
            this.DataGridView.CurrentCellChanged += new EventHandler( DataGridView_CurrentCellChanged );
        }

        /// <summary>
        /// Fires for any current-cell change in the grid; a button still drawn pushed is released
        /// and the cell repainted.
        /// </summary>
        void DataGridView_CurrentCellChanged( object sender, EventArgs e )
        {
            if (m_pressed)
            {
                m_pressed = false;
                this.DataGridView.InvalidateCell( this );
            }
        }



        public override Type EditType
        {
            get { return typeof( CabinetTextGridControl ); }
        }

        /// <summary>
        /// Typed as object so a cell can store either a double or a Cabinet.
        /// </summary>
        public override Type ValueType
        {
            get { return typeof( object ); }
        }

        /// <summary>
        /// An empty string, which GetFormattedValue shows as zero and CabinetOrDouble turns into
        /// 0.0.
        /// </summary>
        public override object DefaultNewRowValue
        {
            get { return string.Empty; }
        }


        protected Rectangle DropDownButton( Rectangle cellBounds )
        {
            // An 18-pixel-wide strip at the right edge, full height. For example, X=100 and
            // Width=80 give a strip starting at 180 - 18 = 162.
            return new Rectangle( cellBounds.Right - 18, cellBounds.Top, 18, cellBounds.Height );
        }

        protected override void OnMouseDown( DataGridViewCellMouseEventArgs e )
        {
            Rectangle r = DataGridView.GetCellDisplayRectangle( e.ColumnIndex, e.RowIndex, false );
            // e.Location is relative to the cell, so the strip is computed on a rectangle at the
            // origin with the displayed size. With width 80, x values 62 to 79 hit it, because
            // Contains excludes the right edge.
            if (DropDownButton( new Rectangle( 0, 0, r.Width, r.Height ) ).Contains( e.Location ))
            {
                // BeginEdit acts on the current cell, so the clicked cell is made current first.
                if (DataGridView.CurrentCellAddress != new Point( e.ColumnIndex, e.RowIndex ))
                    DataGridView.CurrentCell = DataGridView.Rows[e.RowIndex].Cells[e.ColumnIndex];
                // BeginEdit does nothing on a cell in edit (Mono puts a clicked cell there before
                // this mouse-down), so its editing control takes the request directly.
                if (DataGridView.IsCurrentCellInEditMode)
                    ((CabinetTextGridControl)DataGridView.EditingControl).DropImmediatly( true );
                else
                    m_DropImmediatly = true;
                // The pushed look is drawn and the mouse captured before BeginEdit, then reset and
                // redrawn once BeginEdit returns.
                m_pressed = true;
                DataGridView.Capture = true;
                DataGridView.InvalidateCell( this );
                DataGridView.BeginEdit( true );
                m_pressed = false;
                DataGridView.InvalidateCell( this );
            }
        }

        // Override the OnMouseUp protected method to reset the value of the m_pressed flag 
        // and release the DataGridView for future moues clicks.
        protected override void OnMouseUp( DataGridViewCellMouseEventArgs e )
        {
            // Releases the capture taken in OnMouseDown and redraws the button unpressed.
            m_pressed = false;
            DataGridView.Capture = false;
            DataGridView.InvalidateCell( this );
        }


        protected override void Paint( Graphics graphics, Rectangle clipBounds, Rectangle cellBounds, int rowIndex,
            DataGridViewElementStates cellState, object value, object formattedValue, string errorText,
            DataGridViewCellStyle cellStyle, DataGridViewAdvancedBorderStyle advancedBorderStyle, DataGridViewPaintParts paintParts )
        {
            // The base draws the text first, so the button is painted over it. The button appears
            // only on the current cell and only when its stored Value is a Cabinet.
            base.Paint( graphics, clipBounds, cellBounds, rowIndex, cellState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, paintParts );
            if ((cellState & DataGridViewElementStates.Visible) != 0)
            {
                if (DataGridView.CurrentCell == this && Value is Cabinet)
                    ControlPaint.DrawComboButton( graphics, DropDownButton( cellBounds ), m_pressed ? ButtonState.Pushed : ButtonState.Normal );
            }
            // The dark gray frame is drawn on every cell, moved one pixel up and left.
            cellBounds.Offset( -1, -1 );
            graphics.DrawRectangle( Pens.DarkGray, cellBounds );
        }

        public override object ParseFormattedValue( object formattedValue, DataGridViewCellStyle cellStyle,
            TypeConverter formattedValueTypeConverter, TypeConverter valueTypeConverter )
        {
            // Only a CabinetOrDouble is accepted; anything else, including a string, throws
            // ArgumentException. A Cabinet is returned as is, otherwise the double.
            if (!(formattedValue is CabinetOrDouble)) throw new ArgumentException();
            CabinetOrDouble fc = formattedValue as CabinetOrDouble;
            if (fc.CabinetValue != null) return fc.CabinetValue;
            else return fc.DoubleValue;
        }

    }

    /// <summary>
    /// A column whose cell template must be a CabinetCell; its NFC setting reaches new cells
    /// through the template.
    /// </summary>
    public class CabinetColumn : DataGridViewColumn
    {
        private NumberFormatCluster m_nfc;

        public CabinetColumn()
            : base( new CabinetCell() )
        {
        }

        public NumberFormatCluster NFC
        {
            get { return m_nfc; }
            set
            {
                // Only the template is updated; cells already created keep their own m_nfc, while
                // cells cloned afterwards get the new one.
                m_nfc = value ;
                (this.CellTemplate as CabinetCell).NFC = value; 
            }
        }
                
        public override DataGridViewCell CellTemplate
        {
            get
            {
                return base.CellTemplate;
            }
            set
            {
                // Only a CabinetCell or a cell derived from it gets through.
                if (value != null && !typeof( CabinetCell ).IsAssignableFrom( value.GetType() ))
                {
                    throw new InvalidCastException( "Must be a CustomCell" );
                }
                base.CellTemplate = value;
            }
        }
    }

    /// <summary>
    /// Converts between text and Cabinet, using the optional currency format for parsing and
    /// printing.
    /// </summary>
    public class CabinetConverter : TypeConverter
    {
        private currency m_numberformat = null;

        public currency NumberFormat
        {
            get { return m_numberformat; }
            set { m_numberformat = value; }
        }

        public CabinetConverter()
            : base()
        { 
        }

        public override bool CanConvertFrom( ITypeDescriptorContext context, Type sourceType )
        {
            if (sourceType == typeof( string )) return true;
            else if (sourceType == typeof( DBNull )) return true;
            else return base.CanConvertFrom( context, sourceType );
        }

        /// <summary>
        /// A string is parsed with double.TryParse under the current culture, or with the format's
        /// TryParse when one is set, and becomes a new Cabinet with that FixedValue, for example
        /// "12.5" gives FixedValue 12.5. The culture argument is not used. DBNull gives an empty
        /// Cabinet, and a Cabinet is returned unchanged. An unparsable string or any other type
        /// ends in InvalidCastException.
        /// </summary>
        public override object ConvertFrom( ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value )
        {
            if (value == null) throw new ArgumentNullException();
            if (value is string)
            {
                double d;
                if (m_numberformat == null)
                {
                    if (double.TryParse( (string)value, out d ))
                        return new Cabinet() {FixedValue = d} ;
                }
                else
                {
                    if (m_numberformat.TryParse( (string)value, out d ))
                        return new Cabinet() { FixedValue = d };
                }
            }
            else
            {
                if (value is DBNull) return new Cabinet();
                if (value is Cabinet) return value;
            }
            throw new InvalidCastException( string.Format( "Cannot convert from {0} to Cabinet", value.GetType() ) );
        }

        /// <summary>
        /// Writes into an existing Cabinet instead of creating one. Only strings are handled;
        /// anything else, or an unparsable string, leaves target unchanged without an error.
        /// </summary>
        public void ConvertFromTo( ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, Cabinet target)
        {
            if (value is string)
            {
                double result;
                if (m_numberformat == null)
                {
                    if (double.TryParse( value as string, out result )) target.FixedValue = result;
                }
                else
                {
                    if (m_numberformat.TryParse( value as string, out result )) target.FixedValue = result;
                }

            }
        }

        public override object ConvertTo( ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, Type destinationType )
        {
            if (destinationType == typeof( string ))
            {
                // The value is cast directly to Cabinet, so any other type throws. A fixed value
                // prints as a number, without unit when a format is set; otherwise Picked is
                // returned as is.
                Cabinet c = (Cabinet)value;
                if (c.IsFix)
                {
                    if (m_numberformat == null)
                        return c.FixedValue.ToString();
                    else
                    return m_numberformat.format(c.FixedValue, NumberFormatFlag.NF_WITHOUT_UNIT);
                }
                else
                    return c.Picked;
            }
            else
                return base.ConvertTo( context, culture, value, destinationType );
        }
    }

    /// <summary>
    /// A control with a combo-styled toggle button on its right that opens CabinetUITypeEditor on
    /// its Cabinet when pressed.
    /// </summary>
    public class CabinetDropableControl : Control
    {
        public event EventHandler ValueModified;

        internal CheckBox _CheckBox;
        private EditorService _EditorService;

        public CabinetDropableControl( Cabinet c )
        {
            _CheckBox = new CheckBox();
            _CheckBox.Appearance = Appearance.Button;
            _CheckBox.TextAlign = ContentAlignment.MiddleCenter;
            // The size comes from Height at construction time; the anchors then keep the button at
            // the right edge and stretch it with the control.
            _CheckBox.Size = new Size( 16, Height - 2 );
            _CheckBox.Location = new Point( Width - 16, 1 );
            _CheckBox.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Right;
            _CheckBox.Paint += new PaintEventHandler( _CheckBox_Paint );
            // Set before the CheckStateChanged handler is attached, and at a time when
            // ValueModified can have no subscribers yet.
            this.Cabinet = c;
            Controls.Add( _CheckBox );
            _CheckBox.CheckStateChanged += new EventHandler( OnCheckStateChanged );
            _EditorService = new EditorService( this );
        }

        public CabinetDropableControl()
            : this( null )
        { }

        private void _CheckBox_Paint( object sender, PaintEventArgs e )
        {
            ControlPaint.DrawComboButton( e.Graphics, _CheckBox.ClientRectangle, _CheckBox.CheckState == CheckState.Checked ? ButtonState.Pushed : ButtonState.Normal );
        }

        [Description( "The currently selected color." )]
        [Category( "Appearance" )]
        public Cabinet Cabinet
        {
            get { return m_Cabinet; }
            set
            {
                // Compares references, so assigning the same object does nothing and never
                // subscribes twice. The order is: unsubscribe the old Cabinet, raise
                // ValueModified, subscribe the new one, then repaint.
                if (value != m_Cabinet)
                {
                    if (m_Cabinet != null) m_Cabinet.PropertyChanged -= new System.ComponentModel.PropertyChangedEventHandler( myCabinet_PropertyChanged );
                    m_Cabinet = value;
                    if (ValueModified != null) ValueModified( this, EventArgs.Empty );
                    if (m_Cabinet != null) m_Cabinet.PropertyChanged += new System.ComponentModel.PropertyChangedEventHandler( myCabinet_PropertyChanged );
                    Invalidate();
                }
            }
        }

        /// <summary>
        /// Any property change inside the current Cabinet repaints the control.
        /// </summary>
        void myCabinet_PropertyChanged( object sender, System.ComponentModel.PropertyChangedEventArgs e )
        {
             Invalidate();
        }

        double m_singlevalue;
        public double SingleValue
        {
            get { return m_singlevalue; }
            // Writes the field directly after unsubscribing the old Cabinet; the control is not
            // invalidated.
            set
            {
                if (m_Cabinet != null) m_Cabinet.PropertyChanged -= new System.ComponentModel.PropertyChangedEventHandler( myCabinet_PropertyChanged );
                m_Cabinet = null;
                m_singlevalue = value;
                // Hides the drop button; the Cabinet setter does not change this visibility.
                _CheckBox.Visible = false;
                if (ValueModified != null) ValueModified( this, EventArgs.Empty );
            }
        }

        void OnCheckStateChanged( object sender, EventArgs e )
        {
            // Checking the button opens the editor; unchecking it closes the drop-down.
            if (_CheckBox.CheckState == CheckState.Checked)
                ShowDropDown();
            else
                CloseDropDown();
        }

        protected void ShowDropDown()
        {
            try
            {
                // EditValue's return value is not used. Unchecking afterwards fires
                // OnCheckStateChanged again, which calls CloseDropDown. If EditValue throws, the
                // exception is only traced and the button stays checked.
                new CabinetUITypeEditor().EditValue( _EditorService, Cabinet );
                _CheckBox.CheckState = CheckState.Unchecked;
            }
            catch( Exception e)
            {
                Trace.WriteLine(e.ToString());
            }

        }

        private void CloseDropDown()
        {
            ((System.Windows.Forms.Design.IWindowsFormsEditorService)_EditorService).CloseDropDown();
        }

        /// <summary>
        /// Fills the rectangle with white and writes fixed text at its top-left only when the
        /// Cabinet has a PickedFactory. The font is created and disposed on each call, and any
        /// exception goes to debug output only.
        /// </summary>
        public static void DoPaint( Graphics g, Rectangle r, Cabinet value )
        {

            try
            {
                // clear background, adjust to your needs
                g.FillRectangle( Brushes.White, r );

                if (value != null)
                {
                    if (value.PickedFactory != null)
                    {
                        using (Font f = new Font( "Arial", 8.25f ))
                            g.DrawString( "00",
                                f, Brushes.Black,
                                  new PointF( r.Left, r.Top ) );
                    }
                }
            }
            catch (Exception e)
            {
                Debug.WriteLine( e.Message );
            }
        }

        /// <summary>
        /// Backing field for Cabinet; SingleValue also sets it to null.
        /// </summary>
        private Cabinet m_Cabinet;
    }
}
