/*
 * Keeps DoubleBox controls and double properties of one object in step in both directions, reading
 * and writing the properties by reflection. AddBinding registers each box with its property, and
 * setting DataSource fills every box from the new object. From then on, a validated box value is
 * written back to the object. A PropertyChanged notification from the object refreshes every box
 * bound to the named property. SetFormats can be called at any time to apply number formats and
 * unit labels to the registered boxes.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Reflection;
using System.Windows.Forms;
using Evdavik.BaseCtrl;

namespace teldarel.common
{
    /// <summary>
    /// Bindet DoubleBoxen in beide Richtungen an Eigenschaften eines Objektes des gegebenen Typs,
    /// jede Box mit ihrem Zahlenformat und ihrer Einheitenbeschriftung.
    /// </summary>
    public class FormattedBinder
    {
        /// <summary>
        /// One registered pairing of a box with its property, with an optional unit label and the
        /// name of the format to look up in a NumberFormatCluster.
        /// </summary>
        private class Binding
        {
            public DoubleBox box;
            public PropertyInfo property;
            public Label unitLabel;
            public string formatName;
        }

        private Type m_type;
        private List<Binding> m_bindings = new List<Binding>();
        private object m_source;

        public FormattedBinder(Type type)
        {
            m_type = type;
        }

        public void AddBinding(Control box, string property, Label unitLabel, string formatName)
        {
            // The cast throws InvalidCastException unless the control is a DoubleBox. GetProperty
            // yields null when the type has no public property of that name, and that case is
            // checked next.
            Binding b = new Binding()
            {
                box = (DoubleBox)box,
                property = m_type.GetProperty(property),
                unitLabel = unitLabel,
                formatName = formatName
            };
            if (b.property == null)
                throw new ArgumentException(string.Format("{0} has no property {1}", m_type.Name, property));
            // The closure captures this binding, so BoxValidated knows which property to write.
            b.box.ValueValidated += delegate(double newvalue) { BoxValidated(b, newvalue); };
            m_bindings.Add(b);
        }

        /// <summary>
        /// Gibt jeder Box ihr Format und jeder Beschriftung dessen Einheit; ohne Format bleibt die
        /// Box beim einfachen Zahlenformat.
        /// </summary>
        public void SetFormats(NumberFormatCluster nfc)
        {
            foreach (Binding b in m_bindings)
            {
                // An unknown name also gives null from the indexer. The box then gets a null
                // format and the label keeps its text.
                currency c = (nfc == null || b.formatName == null) ? null : nfc[b.formatName];
                b.box.Format = c;
                if (c != null && b.unitLabel != null) b.unitLabel.Text = c.unit;
            }
        }

        public object DataSource
        {
            set
            {
                // The old source is unsubscribed first, so that a replaced object no longer pushes
                // its changes into these boxes.
                if (m_source is INotifyPropertyChanged)
                    ((INotifyPropertyChanged)m_source).PropertyChanged -= source_PropertyChanged;
                m_source = value;
                if (m_source is INotifyPropertyChanged)
                    ((INotifyPropertyChanged)m_source).PropertyChanged += source_PropertyChanged;
                foreach (Binding b in m_bindings)
                    Push(b);
            }
        }

        private void Push(Binding b)
        {
            // With no source, each box shows its empty value instead of a number.
            if (m_source == null)
                b.box.Value = b.box.EmptyStringValue;
            else
                b.box.Value = (double)b.property.GetValue(m_source, null);
        }

        private void source_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            // Several boxes may be bound to the same property, and all of them are refreshed.
            // Names are compared exactly.
            foreach (Binding b in m_bindings)
                if (b.property.Name == e.PropertyName) Push(b);
        }

        private void BoxValidated(Binding b, double newvalue)
        {
            // Edits made while no source is set are not stored anywhere.
            if (m_source != null)
                b.property.SetValue(m_source, newvalue, null);
        }
    }
}
