/*
 * Stores a document's members as child elements under the root of an XmlDocument. Each member made
 * by DoCreateMember is an XmlDocDataItem listed in Chunks. Load parses the file; LoadData then
 * binds each chunk to its element and calls each extension's AfterLoad, while a member's object is
 * deserialized through XmlConverter only on first DataObject access. SaveData writes non-readonly
 * members' objects back before Save writes the file, using fresh elements of a newly attached
 * document while a backup is held. XmlConverter stores an object as its serialized root's children
 * plus a type attribute and rebuilds the root when reading.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using System.IO;
using System.Diagnostics;
using System.Linq;

namespace Evdavik.BaseData
{
//--------------------------------------------------------------------------------

    public class XMLBasedDocument : BaseDocument
    {
        /// <summary>
        /// Attached once, by Load or the XmlDocument setter, which both refuse while one is set;
        /// only BackupXmlDocument clears it.
        /// </summary>
        protected XmlDocument m_doc;

        /// <summary>
        /// Every member made by DoCreateMember, walked in creation order by LoadData and SaveData.
        /// </summary>
        protected List<XmlDocDataItem> m_chunks;
        /// <summary>
        /// Stack of detached documents; while non-empty, SaveData writes copies instead of updating
        /// bound elements.
        /// </summary>
        private List<XmlDocument> m_backup;

        public XMLBasedDocument(DocTemplate templ)
            : base(templ)
        { }

    /// <summary>
    /// when copying the profile, m_chunks is cleared and so reconstructed when a member is accessed
    /// </summary>
        [System.Xml.Serialization.XmlIgnore]
        public List<XmlDocDataItem> Chunks
        {
            get
            {
                if (m_chunks == null)
                    m_chunks = new List<XmlDocDataItem>();
                return m_chunks;
            }
        }

        [System.Xml.Serialization.XmlIgnore]
        public XmlDocument XmlDocument
        {
            get
            {
                return m_doc;
            }
            set
            {
                if (m_doc != null)
                    throw new System.InvalidProgramException("Reassign of XMLDocument to XMLBasedDocument not supported");
                m_doc = value;
            }
        }

        /// <summary>
        /// Selects the root's children matching member as an XPath expression. Only the first match
        /// is kept and further matches are removed from the document, so a file with two equal
        /// elements loses the later ones. When none exists and GenerateIfNotExists is set, an empty
        /// element is appended; otherwise null is returned.
        /// </summary>
        internal XmlElement GetChildNode(string member, bool GenerateIfNotExists)
        {
            if (m_doc == null)
                throw new InvalidOperationException("No XMLDocument attached");
            XmlNodeList l = m_doc.DocumentElement.SelectNodes(member);
            XmlElement el = null;
            if (l.Count > 0)
            {
                el = l[0] as XmlElement;
                if (l.Count > 1)
                {
                    for (int i = 1; i < l.Count; i++)
                    {
                        System.Diagnostics.Debug.WriteLine(string.Format("Removing double entry for {0}", member));
                        m_doc.DocumentElement.RemoveChild(l[i]);
                    }
                }
            }
            if ((el == null) & GenerateIfNotExists)
            {
                el = m_doc.CreateElement(member);
                m_doc.DocumentElement.AppendChild(el);
            }
            return el;
        }

        /// <summary>
        /// Only parses; members stay unbound until LoadData runs.
        /// </summary>
        public void Load(string filename)
        {
            if (m_doc != null)
                throw new System.InvalidProgramException("Reassign of XMLDocument to XMLBasedDocument not supported");
            m_doc = new XmlDocument();
            // With no resolver, parsing fetches no external DTDs or entities.
            m_doc.XmlResolver = null;
            m_doc.Load(filename);
            m_name = filename;
        }

        public void Load(System.IO.Stream str, string documentname)
        {
            if (m_doc != null)
                throw new System.InvalidProgramException("Reassign of XMLDocument to XMLBasedDocument not supported");
            m_doc = new XmlDocument();
            m_doc.XmlResolver = null;
            m_doc.Load(str);
            m_name = documentname;
        }

        /// <summary>
        /// Writes the XML as it stands; SaveData must run first for member objects to reach it.
        /// </summary>
        public void Save(string filename)
        {
            XmlDocument.Save(filename);
            m_name = filename;
        }

        public void Save(System.IO.Stream str)
        {
            XmlDocument.Save(str);
        }

        public void SaveAs(System.IO.Stream str, string filename)
        {
            XmlDocument.Save(str);
            m_name = filename;
        }

    /// <summary>
    /// called after file is loaded
    /// </summary>
        public void LoadData()
        {
            if (m_doc == null)
                throw new InvalidOperationException("No XMLDocument attached");
            foreach (var c in Chunks)
                c.Load(this);
            foreach (var e in m_extensions)
                e.AfterLoad();
        }

    /// <summary>
    /// called by PrepareSave before saving the file
    /// </summary>
        public void SaveData()
        {
            if (m_doc == null)
                throw new InvalidOperationException("No XMLDocument attached");
            // A held backup means the attached document is new while each member's bound element
            // belongs to the old one; Save would throw its document mismatch, so SaveCopy appends
            // new elements instead.
            if ((m_backup == null || m_backup.Count == 0))
            { // regular save
                foreach (var c in Chunks)
                    if (!string.IsNullOrEmpty(c.Name) && !c.Specification.IsReadonly)
                        c.Save(m_doc);
            }
            else
            { // save into a separate xml document as used for copys
                foreach (var c in Chunks)
                    if (!string.IsNullOrEmpty(c.Name) && !c.Specification.IsReadonly)
                        c.SaveCopy(m_doc);
            }
        }

        #region MemberMgmt

        /// <summary>
        /// Registering in Chunks is what makes the member take part in LoadData and SaveData.
        /// </summary>
        protected override IDocumentMember DoCreateMember(IDocumentMemberSpecification specification)
        {
            var res = new XmlDocDataItem(this, specification);
            Chunks.Add(res);
            return res;
        }
        #endregion
        /// <summary>
        /// One member: its bound XML element and a lazily built data object.
        /// </summary>
        public class XmlDocDataItem : IDocumentMember
        {
            private XMLBasedDocument m_document;
            protected object m_dataobject;
            protected XmlElement m_xmlrepresentation;

            private Dictionary<string, IDocumentMember> m_BackwardCompatibleMember;

            private IDocumentMemberSpecification m_specification;

            public XmlDocDataItem(XMLBasedDocument document, IDocumentMemberSpecification specification)
            {
                // A null specification throws ArgumentException, as every property below reads it.
                if (specification == null)
                    throw new ArgumentException();
                m_specification = specification;
                m_document = document;
            }

            public override string ToString()
            {
                return string.Format("XmlDocDataItem {0}-{3} XmlData:{1} ObjectData:{2}", this.m_specification.MemberName, this.m_xmlrepresentation != null, this.m_dataobject != null, m_specification.DataType.Name);
            }

            void IDocumentMember.DocumentCreationFinished(IDocument doc)
            {}

            #region IDocumentMember Member

            public IDocument Document { get { return m_document; } }

            /// <summary>
            /// IDocumentMemberRepresentObject.ProfileMemberSpecification
            /// </summary>
            public IDocumentMemberSpecification Specification
            {
                get
                {
                    return m_specification;
                }
            }

            public string Name
            {
                get { return m_specification.MemberName; }
            }

            /// <summary>
            /// type of m_dataobject
            /// </summary>
            public Type DataType
            {
                get { return m_specification.DataType; }
            }

            public Dictionary<string, IDocumentMember> BackwardCompatibleMember
            {
                get { return m_BackwardCompatibleMember; }
            }

            #endregion IDocumentMember Member

            public event DataObjectChangedHandler DataObjectChanged;

            /// <summary>
            /// Converts current XMLElement m_xmlrepresentation and sets m_dataobject
            /// </summary>
            protected virtual void XmlToObject(XmlElement xml)
            {
                try
                {
                    m_dataobject = XmlConverter.XMLToObject(xml, DataType);
                    if (DataObjectChanged != null)
                        DataObjectChanged(this);
                }
                catch (Exception exc)
                {
                    ErrorHandler.ReportError(exc);
                }
            }

            /// <summary>
            /// Sets currentXMLElement m_xmlrepresentation according to m_dataobject
            /// </summary>
            protected virtual void ObjectToXML(XmlElement xml)
            {
                try
                {
                    XmlConverter.ObjectToXML(m_dataobject, xml, true);
                }
                catch (Exception exc)
                {
                    ErrorHandler.ReportError(exc);
                }
            }

            /// <summary>
            /// The lock is on the specification, shared by members built from it. A cached object
            /// is returned directly; otherwise the element is deserialized, AutoCreate fills in
            /// when that yields nothing, and AfterLoadObject runs on any resulting object. Example:
            /// an empty element gives null, so an AutoCreate member gets CreateObject's default. If
            /// every step yields null, the next read tries again.
            /// </summary>
            public object DataObject
            {
                get
                {
                    lock (m_specification)
                    {      /* lock on specification may prevent simulatenous deserialization */
                        if (m_dataobject == null)
                        {
                            if (m_xmlrepresentation != null)
                                XmlToObject(m_xmlrepresentation);
                            if (m_dataobject == null && m_specification.AutoCreate) // must do it, else data structures will not get loaded.
                                m_dataobject = m_specification.CreateObject(Document);
                            if (m_dataobject != null)
                                m_specification.AfterLoadObject(this);
                        }
                    }
                    return m_dataobject;
                }
                // Content and attributes of the element are cleared so stale XML cannot be
                // deserialized later; Save rewrites it from the new object. Setting null leaves an
                // empty element, so the next read falls through to AutoCreate.
                set
                {
                    m_dataobject = value;
                    if (m_xmlrepresentation != null)
                        m_xmlrepresentation.RemoveAll();
                    if (DataObjectChanged != null)
                        DataObjectChanged(this);
                }
            }

            /// <summary>
            /// Always false; nothing here tracks changes.
            /// </summary>
            public bool IsModified { get { return false; } }

            /// <summary>
            /// For XML based profiles. Must be passed the XmlDocument
            /// </summary>
            /// <param name="doc"></param>
            public void Load(XMLBasedDocument doc)
            {
                m_xmlrepresentation = doc.GetChildNode(m_specification.ExternalName, !m_specification.IsReadonly && !string.IsNullOrEmpty(m_specification.MemberName) && !m_specification.AutoCreate);
                m_dataobject = null;
                // Each older specification gets its own member, loaded the same way. If it binds
                // the very element this member holds, this member gives it up so the data is read
                // only under the old specification. As older specifications must not auto-create,
                // a non-null m.DataObject means stored data was found; such members are kept by
                // name, and a repeated name makes Dictionary.Add throw.
                if (m_specification.BackwardCompatibleSpecification != null)
                {
                    foreach (IDocumentMemberSpecification c in m_specification.BackwardCompatibleSpecification)
                    {
                        XmlDocDataItem m;
                        m = c is MemberSpecification ? (c as MemberSpecification).CreateMember(doc) as XmlDocDataItem : new XmlDocDataItem(doc, c);
                        Debug.Assert(!c.AutoCreate);
                        m.Load(doc);
                        if (m_xmlrepresentation != null)
                            if (m_xmlrepresentation == m.m_xmlrepresentation)
                                m_xmlrepresentation = null;
                        if (m.DataObject != null)
                        {
                            if (m_BackwardCompatibleMember == null)
                                m_BackwardCompatibleMember = new Dictionary<string, IDocumentMember>();
                            m_BackwardCompatibleMember.Add(m.Name, m);
                        }
                    }
                }
            }

            /// <summary>
            /// When set, Save and SaveCopy write nothing for this member.
            /// </summary>
            public bool ForceReadonly { get; set; }

            /// <summary>
            /// For XML based profiles. Must be passed an XmlDocument to save into.
            /// </summary>
            /// <param name="doc"></param>
            public void Save(XmlDocument doc)
            {
                if (m_dataobject != null && !ForceReadonly)
                {
                    if (m_xmlrepresentation == null)
                    {
                        m_xmlrepresentation = doc.CreateElement(m_specification.ExternalName);
                        doc.DocumentElement.AppendChild(m_xmlrepresentation);
                    }
                    else
                    {
                        m_xmlrepresentation.RemoveAll();
                        if (doc != m_xmlrepresentation.OwnerDocument)
                            throw new InvalidOperationException("document mismatch");
                    }
                    ObjectToXML(m_xmlrepresentation);
                }
            }

            /// <summary>
            /// The new element is not bound, so the member keeps its original element for when the
            /// old document is restored. Members whose object was never read or set add nothing to
            /// the copy.
            /// </summary>
            public void SaveCopy(XmlDocument doc)
            {
                if (m_dataobject != null && !ForceReadonly)
                {
                    XmlElement el = doc.CreateElement(m_specification.ExternalName);
                    doc.DocumentElement.AppendChild(el);
                    ObjectToXML(el);
                }
            }
        }

        /// <summary>
        /// Pushes and detaches the attached document so Load or the XmlDocument setter can attach
        /// another; RestoreXmlDocument pops it back.
        /// </summary>
        public void BackupXmlDocument()
        {
            if (m_backup == null)
                m_backup = new List<XmlDocument>();
            m_backup.Add(m_doc);
            m_doc = null;
        }

        /// <summary>
        /// Restores the latest backup and drops the attached document; without a prior
        /// BackupXmlDocument, Last throws.
        /// </summary>
        public void RestoreXmlDocument()
        {
            m_doc = m_backup.Last();
            m_backup.RemoveAt(m_backup.Count - 1);
        }
    }

//--------------------------------------------------------------------------------

    public class XmlConverter
    {
        /// <summary>
        /// Serializes with XmlSerializer and copies only the serialized root's children into
        /// element, dropping the root's name and namespace declarations. Example: class Foo with
        /// field A = 1 serializes as &lt;Foo&gt;&lt;A&gt;1&lt;/A&gt;&lt;/Foo&gt;, so element gets
        /// &lt;A&gt;1&lt;/A&gt; and a type attribute with Foo's full name; the string "x" gives
        /// just a text node. newobject must not be null, as its runtime type picks the serializer.
        /// </summary>
        static public void ObjectToXML(object newobject, XmlElement element, bool AddTypeSpec)
        {
            var xmlser = new System.Xml.Serialization.XmlSerializer(newobject.GetType());
            var tw = new System.IO.StringWriter();
            var twr = new XmlTextWriter(tw);
            twr.Formatting = System.Xml.Formatting.Indented;
            xmlser.Serialize(twr, newobject);
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(tw.ToString());
            tw.Close();
            // Import is needed because the parsed nodes belong to a temporary document.
            foreach (XmlNode c in doc.DocumentElement.ChildNodes)
                element.AppendChild(element.OwnerDocument.ImportNode(c, true));
            if (AddTypeSpec)
                element.SetAttribute("type", newobject.GetType().FullName);
        }

        /// <summary>
        /// The element is created in doc but not appended; the caller places it.
        /// </summary>
        static public XmlElement ObjectToXMLElement(XmlDocument doc, object newobject, string elementname, bool AddTypeSpec = true)
        {
            var element = doc.CreateElement(elementname);
            ObjectToXML(newobject, element, AddTypeSpec);
            return element;
        }

        /// <summary>
        /// Uses a throwaway document, so the result must be imported before joining another
        /// document.
        /// </summary>
        static public XmlElement ObjectToXMLElement(object newobject, string elementname, bool AddTypeSpec = true)
        {
            return ObjectToXMLElement(new XmlDocument(), newobject, elementname, AddTypeSpec);
        }

        /// <summary>
        /// Type comes from the type attribute, defaulting to String. Type.GetType resolves names
        /// without an assembly only from the calling assembly and mscorlib, so a short name like
        /// "Int32" fails and is retried as "System.Int32".
        /// </summary>
        static public object XMLToObject(XmlElement xml)
        {
            if (xml == null)
                return null;
            var typename = xml.GetAttribute("type");
            if (string.IsNullOrEmpty(typename))
                typename = "String";     // default is string, backwardcomp
            var elmtype = Type.GetType(typename);
            if (elmtype == null)
                elmtype = Type.GetType("System." + typename);
            return XMLToObject(xml.InnerXml, elmtype);
        }

        /// <summary>
        /// A missing or empty element gives null, which DataObject treats as no stored data.
        /// </summary>
        static public object XMLToObject(XmlElement xml, Type ElementType)
        {
            if (xml == null || string.IsNullOrEmpty(xml.InnerXml))
                return null;
            return XMLToObject(xml.InnerXml, ElementType);
        }

        /// <summary>
        /// Strings get a dummy &lt;s&gt; root and are read back as text, so a&amp;amp;b gives
        /// a&amp;b. Value types are parsed from the text by their converter with invariant culture;
        /// one without a string converter gives null. Other types need the root rebuilt, and arrays
        /// are rejected.
        /// </summary>
        static public object XMLToObject(string xml, Type ElementType)
        {
            if (ElementType == typeof(string))
                return XMLRootToObject("<s>" + xml + "</s>", ElementType);
            else if (ElementType.IsValueType)
            {
                var cnv = System.ComponentModel.TypeDescriptor.GetConverter(ElementType);
                if (cnv.CanConvertFrom(typeof(string)))
                    return cnv.ConvertFrom(null, System.Globalization.CultureInfo.InvariantCulture, xml);
                else
                {
                    Debug.Assert(false, "inconvertible Profile Type " + ElementType.FullName);
                    return null;
                }
            }
            else
            {
                if (ElementType.IsArray)
                    throw new InvalidOperationException("unsupported type for deserialization");
                var xmlser = new System.Xml.Serialization.XmlSerializer(ElementType);
                // Rewraps the inner XML in the root name and namespace the serializer expects,
                // undoing ObjectToXML dropping it.
                var strrd = new StringReader(string.Format("<?xml version=\"1.0\" encoding=\"utf-8\"?><{0} xmlns=\"{2}\">{1}</{0}>", XMLTypeName(ElementType), xml,
                    new System.Xml.Serialization.XmlReflectionImporter().ImportTypeMapping(ElementType).Namespace));
                var readr = new XmlTextReader(strrd);
                return xmlser.Deserialize(readr);
            }
        }
        /// <summary>
        /// Expects xml to include its root element. Strings return the root's text, value types
        /// pass the whole string to their converter, and other types get an XML declaration
        /// prepended and are deserialized with no resolver; arrays are rejected.
        /// </summary>
        static public object XMLRootToObject(string xml, Type ElementType)
        {
            if (ElementType == typeof(string))
                return new XmlDocument { InnerXml = xml }.DocumentElement.InnerText;
            else if (ElementType.IsValueType)
            {
                var cnv = System.ComponentModel.TypeDescriptor.GetConverter(ElementType);
                if (cnv.CanConvertFrom(typeof(string)))
                    return cnv.ConvertFrom(null, System.Globalization.CultureInfo.InvariantCulture, xml);
                else
                {
                    Debug.Assert(false, "inconvertible Profile Type " + ElementType.FullName);
                    return null;
                }
            }
            else
            {
                if (ElementType.IsArray)
                    throw new InvalidOperationException("unsupported type for deserialization");
                var xmlser = new System.Xml.Serialization.XmlSerializer(ElementType);
                var strrd = new StringReader("<?xml version=\"1.0\" encoding=\"utf-8\"?>" + xml);
                var readr = new XmlTextReader(strrd);
                readr.XmlResolver = null;
                return xmlser.Deserialize(readr);
            }
        }
        /// <summary>
        /// Must match the root name XmlSerializer uses, honoring XmlRoot, then XmlType, each where
        /// it sets a name, then the serializer's own name (the class name, "ArrayOfX" for a list of X).
        /// </summary>
        static public string XMLTypeName(Type T)
        { // Typename for XML may be overridden
            var attr = T.GetCustomAttributes(typeof(System.Xml.Serialization.XmlRootAttribute), false);
            if (attr.Length != 0 && !string.IsNullOrEmpty((attr[0] as System.Xml.Serialization.XmlRootAttribute).ElementName))
                return (attr[0] as System.Xml.Serialization.XmlRootAttribute).ElementName;
            attr = T.GetCustomAttributes(typeof(System.Xml.Serialization.XmlTypeAttribute), false);
            if (attr.Length != 0 && !string.IsNullOrEmpty((attr[0] as System.Xml.Serialization.XmlTypeAttribute).TypeName))
                return (attr[0] as System.Xml.Serialization.XmlTypeAttribute).TypeName;
            return new System.Xml.Serialization.XmlReflectionImporter().ImportTypeMapping(T).ElementName;
        }
    }
}
