// Stand-in for Telerik UI for WinForms, written for this project: the grid's data side. A grid
// shows the items of its DataSource (an IList; the program gives a BindingList or null), reads
// and writes their properties by column FieldName through PropertyDescriptors, and follows an
// IBindingList's ListChanged.
using System;
using System.Collections;
using System.ComponentModel;
using System.Globalization;

namespace Telerik.WinControls.Data
{
    public class BindingSourceView
    {
        object dataSource;
        IBindingList bindingList;
        IList list = new object[0];

        internal event ListChangedEventHandler ListChanged;

        internal object DataSource
        {
            get => dataSource;
            set
            {
                if (bindingList != null) bindingList.ListChanged -= OnListChanged;
                dataSource = value;
                if (value is IList il) list = il;
                else list = new object[0];
                bindingList = list as IBindingList;
                if (bindingList != null) bindingList.ListChanged += OnListChanged;
                OnListChanged(this, new ListChangedEventArgs(ListChangedType.Reset, -1));
            }
        }

        internal IList List => list;

        static PropertyDescriptor Find(object item, string name)
        {
            if (item == null || string.IsNullOrEmpty(name)) return null;
            return TypeDescriptor.GetProperties(item).Find(name, true);
        }

        internal object GetValue(object item, string name) => Find(item, name)?.GetValue(item);

        /// <summary>
        /// Converts the value to the property's type and sets it; false when it does not convert or
        /// equals the value the property has. The grid's editors give null, a value of the
        /// property's own type, or a string (converted in the current culture).
        /// </summary>
        internal bool SetValue(object item, string name, object value)
        {
            PropertyDescriptor pd = Find(item, name);
            if (pd == null || pd.IsReadOnly) return false;
            if (!TryConvert(value, pd.PropertyType, out object converted)) return false;
            if (Equals(pd.GetValue(item), converted)) return false;
            pd.SetValue(item, converted);
            return true;
        }

        static bool TryConvert(object value, Type type, out object result)
        {
            result = value;
            Type target = Nullable.GetUnderlyingType(type) ?? type;
            if (value == null || value == DBNull.Value)
            {
                result = null;
                return !type.IsValueType || target != type;
            }
            if (target.IsInstanceOfType(value)) return true;
            try
            {
                string s = (string)value;
                if (s.Trim().Length == 0 && target != typeof(string)) return false;
                result = TypeDescriptor.GetConverter(target).ConvertFromString(null, CultureInfo.CurrentCulture, s.Trim());
                return true;
            }
            catch (Exception e) when (e is FormatException || e is NotSupportedException || e is InvalidCastException || e is OverflowException || e.InnerException is FormatException)
            {
                return false;
            }
        }

        void OnListChanged(object sender, ListChangedEventArgs e) => ListChanged?.Invoke(this, e);
    }
}

namespace Telerik.WinControls.UI.Localization
{
    /// <summary>Only here for the namespace the program imports; the grid's one text is in RadGridView.</summary>
    public class RadGridLocalizationProvider
    {
    }
}
