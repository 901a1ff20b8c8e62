using System.Collections.Generic;

namespace Evdavik.Styles
{
    /// <summary>
    /// A style entry, identified by its key.
    /// </summary>
    public class Style
    {
        public readonly string key;

        public Style(string key)
        {
            this.key = key;
        }
    }

    /// <summary>
    /// A style value and whether it comes from a parent style class.
    /// </summary>
    public class StyleValue
    {
        public object Value;
        public bool inherited;

        public StyleValue(object value, bool inherited)
        {
            Value = value;
            this.inherited = inherited;
        }
    }

    public delegate void StyleChangedHandler(IStyleClass sender, Style style);

    public interface IStyleClass
    {
        string Label { get; }
        StyleValue GetValue(Style style);
        StyleValue GetExtendedValue(Style style);
    }

    public interface IStyledObject
    {
        IEnumerable<IStyledObject> GetChilds();
        StyleClass GetStyle();
    }

    /// <summary>
    /// The style values of one styled object; a value not set here is inherited from the parent
    /// style class. A change raises StyleChanged here and in every child style class inheriting it.
    /// </summary>
    public class BaseStyleClass : IStyleClass
    {
        protected Dictionary<string, object> m_values = new Dictionary<string, object>();
        protected BaseStyleClass m_parent;

        public event StyleChangedHandler StyleChanged;

        public BaseStyleClass(string label, IStyledObject owner, BaseStyleClass parent)
        {
            Label = label;
            Owner = owner;
            m_parent = parent;
            if (parent != null)
                parent.StyleChanged += (sender, style) => { if (!m_values.ContainsKey(style.key)) OnStyleChanged(style); };
        }

        public string Label { get; private set; }
        public IStyledObject Owner { get; private set; }

        /// <summary>
        /// The own value (null when inherited); setting null clears it, so it is inherited again.
        /// </summary>
        public object this[Style style]
        {
            get
            {
                object value;
                m_values.TryGetValue(style.key, out value);
                return value;
            }
            set
            {
                if (value == null)
                    m_values.Remove(style.key);
                else
                    m_values[style.key] = value;
                OnStyleChanged(style);
            }
        }

        public StyleValue GetValue(Style style)
        {
            return new StyleValue(this[style], !m_values.ContainsKey(style.key));
        }

        public StyleValue GetExtendedValue(Style style)
        {
            if (m_values.ContainsKey(style.key) || m_parent == null)
                return GetValue(style);
            return new StyleValue(m_parent.GetExtendedValue(style).Value, true);
        }

        /// <summary>
        /// Adds this style class and every parent that holds an own value for the style, nearest
        /// first.
        /// </summary>
        public void AllValues(Style style, List<IStyleClass> list)
        {
            if (m_values.ContainsKey(style.key))
                list.Add(this);
            if (m_parent != null)
                m_parent.AllValues(style, list);
        }

        protected void OnStyleChanged(Style style)
        {
            if (StyleChanged != null)
                StyleChanged(this, style);
        }
    }

    public class StyleClass : BaseStyleClass
    {
        public StyleClass(string label, IStyledObject owner, StyleClass parent) : base(label, owner, parent) { }
    }

    /// <summary>
    /// Window messages the styled controls paint on.
    /// </summary>
    public enum ApiMessages
    {
        WM_PAINT = 0x0F,
        WM_ERASEBKGND = 0x14,
        WM_NCPAINT = 0x85
    }
}
