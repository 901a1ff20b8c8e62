// Stand-in for Telerik UI for WinForms, written for this project: the grid's data side. A grid
// shows the items of its DataSource (an IList, an IListSource, or any IEnumerable), reads and
// writes their properties by column FieldName through PropertyDescriptors, and follows an
// IBindingList's ListChanged.
using System;
using System.Collections;
using System.Collections.Generic;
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
                object l = value is IListSource ls ? ls.GetList() : value;
                if (l is IList il) list = il;
                else if (l is IEnumerable e) list = new ArrayList(new List<object>(Cast(e)));
                else list = new object[0];
                bindingList = list as IBindingList;
                if (bindingList != null) bindingList.ListChanged += OnListChanged;
                OnListChanged(this, new ListChangedEventArgs(ListChangedType.Reset, -1));
            }
        }

        static IEnumerable<object> Cast(IEnumerable e)
        {
            foreach (object o in e) yield return o;
        }

        internal IList List => list;

        /// <summary>The properties of the list's items (from ITypedList, the item type or the first item).</summary>
        internal PropertyDescriptorCollection GetItemProperties()
        {
            if (list is ITypedList typed) return typed.GetItemProperties(null);
            Type t = list.GetType();
            foreach (Type i in t.GetInterfaces())
                if (i.IsGenericType && i.GetGenericTypeDefinition() == typeof(IList<>))
                    return TypeDescriptor.GetProperties(i.GetGenericArguments()[0]);
            if (list.Count > 0 && list[0] != null) return TypeDescriptor.GetProperties(list[0]);
            return PropertyDescriptorCollection.Empty;
        }

        static PropertyDescriptor Find(object item, string name)
        {
            if (item == null || string.IsNullOrEmpty(name)) return null;
            return TypeDescriptor.GetProperties(item).Find(name, true);
        }

        internal object GetValue(object item, string name) => Find(item, name)?.GetValue(item);

        /// <summary>
        /// Converts the value to the property's type (strings in the current culture) and sets it;
        /// false when it does not convert or equals the value the property has.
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
                if (value is string s)
                {
                    if (s.Trim().Length == 0 && target != typeof(string)) return false;
                    result = TypeDescriptor.GetConverter(target).ConvertFromString(null, CultureInfo.CurrentCulture, s.Trim());
                }
                else if (value is IConvertible && typeof(IConvertible).IsAssignableFrom(target))
                    result = Convert.ChangeType(value, target, CultureInfo.CurrentCulture);
                else
                    result = TypeDescriptor.GetConverter(target).ConvertFrom(null, CultureInfo.CurrentCulture, value);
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
    /// <summary>The grid's own texts.</summary>
    public class RadGridLocalizationProvider
    {
        internal const string NoDataText = "NoDataText";

        internal static RadGridLocalizationProvider CurrentProvider { get; } = new RadGridLocalizationProvider();

        internal string GetLocalizedString(string id)
        {
            switch (id)
            {
                case NoDataText:
                    return CultureInfo.CurrentUICulture.TwoLetterISOLanguageName == "de" ? "Keine Daten vorhanden" : "No data to display";
                default:
                    return string.Empty;
            }
        }
    }
}
