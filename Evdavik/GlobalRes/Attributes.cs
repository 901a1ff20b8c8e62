using System;

namespace Evdavik.GlobalRes
{
    /// <summary>
    /// Marks a static field or property as a switch that a setup or option page may set by its
    /// display name.
    /// </summary>
    [AttributeUsage(AttributeTargets.Field | AttributeTargets.Property, AllowMultiple = false)]
    public class ExternalSwitchAttribute : Attribute
    {
        public ExternalSwitchAttribute(string displayName)
        {
            DisplayName = displayName;
        }

        public string DisplayName { get; private set; }
        public string Category { get; set; }
        public bool Native { get; set; }
    }

    /// <summary>
    /// Names the configuration file section a class is read from.
    /// </summary>
    [AttributeUsage(AttributeTargets.Class, AllowMultiple = false)]
    public class ConfigFileAttribute : Attribute
    {
        public ConfigFileAttribute(string name, string element, Type type)
        {
        }
    }

    public class EnumClassAttribute : Attribute
    {
        public EnumClassAttribute(string name, string description)
        {
        }

        public virtual string EnumName { get { return GetType().Name; } }
    }

    public interface IKatalogElement
    {
        string Name { get; }
        object GetObject();
    }

    public class GenericKatalogElement : IKatalogElement
    {
        private readonly object m_value;

        public GenericKatalogElement(string key, object value)
        {
            Name = key;
            m_value = value;
        }

        public string Name { get; private set; }

        public object GetObject()
        {
            return m_value;
        }
    }
}
