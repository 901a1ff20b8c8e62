// Stand-in for Telerik UI for WinForms, written for this project: grid editors.
//
// Base class for an editor: BaseGridEditor. Override CreateEditorElement() (called once, on the
// first EditorElement read) and Value; the grid sets Value to the cell's value, calls
// BeginEdit(), and at the end EndEdit() and reads Value. OnKeyDown: Return ends the edit,
// Escape cancels it. OnValueChanging is where a value change may be cancelled (e.Cancel);
// nothing in the grid objects to a change, so it leaves e as it is.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace Telerik.WinControls.UI
{
    public abstract class BaseGridEditor
    {
        RadElement editorElement;

        /// <summary>The element shown over the cell while editing.</summary>
        public virtual RadElement EditorElement => editorElement ?? (editorElement = CreateEditorElement());

        protected abstract RadElement CreateEditorElement();

        public abstract object Value { get; set; }

        /// <summary>The grid that runs the edit.</summary>
        internal RadGridView OwnerGrid { get; private set; }

        internal virtual void Initialize(RadGridView owner, object value)
        {
            OwnerGrid = owner;
            Value = value;
        }

        public virtual void BeginEdit()
        {
        }

        public virtual bool EndEdit() => true;

        public virtual void OnKeyDown(KeyEventArgs e)
        {
            if (OwnerGrid == null) return;
            if (e.KeyCode == Keys.Return)
            {
                OwnerGrid.EndEdit();
                e.Handled = true;
            }
            else if (e.KeyCode == Keys.Escape)
            {
                OwnerGrid.CancelEdit();
                e.Handled = true;
            }
        }

        protected virtual void OnValueChanging(ValueChangingEventArgs e)
        {
        }
    }

    /// <summary>Edits the cell's text; Value is the text (the grid converts it to the item's type).</summary>
    internal class RadTextBoxEditor : BaseGridEditor
    {
        protected override RadElement CreateEditorElement() => new RadTextBoxElement { StretchVertically = true };

        RadTextBoxElement Box => (RadTextBoxElement)EditorElement;

        internal override void Initialize(RadGridView owner, object value)
        {
            base.Initialize(owner, value);
            GridViewDataColumn c = OwnerGrid?.CurrentColumn;
            Box.TextAlign = c != null && RadElement.Horizontal(c.TextAlignment) == StringAlignment.Far ? HorizontalAlignment.Right : HorizontalAlignment.Left;
        }

        /// <summary>Up and Down end the edit and move to the row above or below.</summary>
        public override void OnKeyDown(KeyEventArgs e)
        {
            if ((e.KeyCode == Keys.Up || e.KeyCode == Keys.Down) && OwnerGrid != null)
            {
                RadGridView grid = OwnerGrid;
                grid.EndEdit();
                grid.MoveCurrentRow(e.KeyCode == Keys.Up ? -1 : 1);
                e.Handled = true;
                return;
            }
            base.OnKeyDown(e);
        }

        public override object Value
        {
            get => Box.Text;
            set => Box.Text = Convert.ToString(value, System.Globalization.CultureInfo.CurrentCulture);
        }
    }

    /// <summary>A drop-down list of a combo box column's items.</summary>
    internal class RadDropDownListEditorElement : LightVisualElement, IControlHostElement
    {
        readonly ComboBox combo = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList, Visible = false, DisplayMember = "Value" };

        public RadDropDownListEditorElement()
        {
            combo.KeyDown += (s, e) =>
            {
                OnKeyDown(e);
                if (!e.Handled && !combo.DroppedDown) ElementTree?.OnUnhandledKeyDown(e);
            };
        }

        Control IControlHostElement.HostedControl => combo;

        internal void SetItems(IEnumerable<KeyValuePair<object, string>> items)
        {
            combo.Items.Clear();
            foreach (var item in items) combo.Items.Add(item);
        }

        public object SelectedValue
        {
            get => combo.SelectedItem is KeyValuePair<object, string> p ? p.Key : null;
            set
            {
                for (int i = 0; i < combo.Items.Count; i++)
                    if (Equals(((KeyValuePair<object, string>)combo.Items[i]).Key, value)) { combo.SelectedIndex = i; return; }
                combo.SelectedIndex = -1;
            }
        }

        protected override SizeF MeasureOverride(SizeF availableSize) => new SizeF(80, combo.PreferredHeight);

        internal override void OnElementTreeChanged(RadControl oldTree, RadControl newTree)
        {
            if (oldTree != null && combo.Parent == oldTree) oldTree.Controls.Remove(combo);
            if (newTree != null) newTree.Controls.Add(combo);
        }

        protected override void DisposeManagedResources()
        {
            combo.Dispose();
            base.DisposeManagedResources();
        }
    }

    internal class RadDropDownListEditor : BaseGridEditor
    {
        protected override RadElement CreateEditorElement() => new RadDropDownListEditorElement();

        RadDropDownListEditorElement List => (RadDropDownListEditorElement)EditorElement;

        internal override void Initialize(RadGridView owner, object value)
        {
            var grid = owner;
            List.SetItems((grid?.CurrentColumn as GridViewComboBoxColumn)?.GetItems() ?? Enumerable.Empty<KeyValuePair<object, string>>());
            base.Initialize(owner, value);
        }

        public override object Value
        {
            get => List.SelectedValue;
            set => List.SelectedValue = value;
        }
    }
}
