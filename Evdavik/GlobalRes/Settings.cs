/*
 * Holds named setting objects in a dictionary that is filled from an XML file when the store is
 * built and written back in full by Save. Each entry stores its value's assembly-qualified type
 * and XmlSerializer output, which lets Read rebuild the object. My.Settings gives each executable
 * one shared store.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Xml;
using System.Xml.Serialization;

namespace Evdavik.GlobalRes
{
    /// <summary>
    /// The user settings of an application: objects stored by name and written as XML, each with
    /// its type, to the user's application data folder by Save().
    /// </summary>
    public class SettingsStore
    {
        /// <summary>
        /// Lookups ignore case, so "Theme" and "theme" are the same entry.
        /// </summary>
        private readonly Dictionary<string, object> m_values = new Dictionary<string, object>(StringComparer.InvariantCultureIgnoreCase);
        private readonly string m_file;

        public SettingsStore(string file)
        {
            m_file = file;
            if (File.Exists(file))
                Read();
        }

        /// <summary>
        /// The stored object, or null for an unknown name.
        /// </summary>
        public object this[string name]
        {
            get
            {
                object o;
                return m_values.TryGetValue(name, out o) ? o : null;
            }
            // Setting null keeps the key, but Save skips it, so the entry is gone after the next
            // save and load.
            set { m_values[name] = value; }
        }

        public void Save()
        {
            Directory.CreateDirectory(Path.GetDirectoryName(m_file));
            XmlDocument doc = new XmlDocument();
            XmlElement root = doc.CreateElement("Settings");
            doc.AppendChild(root);
            foreach (KeyValuePair<string, object> kv in m_values)
            {
                if (kv.Value == null)
                    continue;
                XmlElement item = doc.CreateElement("Setting");
                item.SetAttribute("name", kv.Key);
                item.SetAttribute("type", kv.Value.GetType().AssemblyQualifiedName);
                StringWriter sw = new StringWriter();
                // If the value's type cannot be XML-serialized, this throws out of Save before the
                // file is written.
                new XmlSerializer(kv.Value.GetType()).Serialize(sw, kv.Value);
                // InnerText escapes the serialized XML, so it is stored as text and not as nested
                // elements.
                item.InnerText = sw.ToString();
                root.AppendChild(item);
            }
            doc.Save(m_file);
        }

        private void Read()
        {
            try
            {
                XmlDocument doc = new XmlDocument();
                doc.Load(m_file);
                foreach (XmlElement item in doc.DocumentElement.SelectNodes("Setting"))
                {
                    Type t = Type.GetType(item.GetAttribute("type"));
                    // Entries whose type cannot be found are skipped.
                    if (t != null)
                        m_values[item.GetAttribute("name")] = new XmlSerializer(t).Deserialize(new StringReader(item.InnerText));
                }
            }
            catch (Exception ex)
            {
                // A bad file stops reading here. Entries read so far are kept, and the next Save
                // overwrites the file.
                System.Diagnostics.Debug.WriteLine(ex.Message);
            }
        }
    }

    public static class My
    {
        /// <summary>
        /// For App.exe the file is Evdavik\App.settings.xml under the user's ApplicationData
        /// folder.
        /// </summary>
        public static readonly SettingsStore Settings = new SettingsStore(Path.Combine(
            Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Evdavik",
            Path.GetFileNameWithoutExtension(AppDomain.CurrentDomain.FriendlyName) + ".settings.xml"));
    }
}
