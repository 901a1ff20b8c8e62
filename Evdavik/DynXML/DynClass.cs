/*
 * Maps XML elements to objects through pluggable specifications. UniversalSpec binds one type to
 * an element name and loads or saves it through XmlConverter. DynClass exposes its children to
 * XmlSerializer as an XmlAnyElement array. On read, DynXmlLoad offers each element to the specs in
 * order, keeps the first object produced, and stores elements no spec claims as unknown. On write,
 * DynXmlSave emits the unknown elements plus every spec's output for each object; a lone object of
 * the default spec's type is written as element text instead.
 */
using System;
using System.Collections.Generic;

using System.Xml;
using System.Xml.Serialization;
using System.Collections;
using Evdavik.BaseData;

namespace Evdavik.DynXML
{
    /// <summary>
    /// a sample generic Spec plugin
    /// </summary>
    public class UniversalSpec : IDynXMLSpecification
    {
        /// <summary>
        /// Public fields set by the caller; IsDefault is exposed to the interface through the
        /// explicit property below.
        /// </summary>
        public System.Type type;
        public string elementname;
        public bool IsDefault;

        public UniversalSpec( System.Type type, string elementname )
        {
            this.type = type;
            this.elementname = elementname;
        }

        /// <summary>
        /// Element name comes from XmlType's TypeName first, then XmlRoot's ElementName, each where
        /// set, else the bare class name.
        /// </summary>
        public UniversalSpec( System.Type type )
        {
            // For example, [XmlType("pos")] gives "pos"; with no name on either attribute, a class
            // called Item gives "Item".
            this.type = type;
            object[] attribs = type.GetCustomAttributes( typeof( XmlTypeAttribute ), false );
            if (attribs.Length != 0 && !string.IsNullOrEmpty( ( attribs[0] as XmlTypeAttribute ).TypeName ))
                this.elementname = ( attribs[0] as XmlTypeAttribute ).TypeName;
            else
            {
                attribs = type.GetCustomAttributes( typeof( XmlRootAttribute ), false );
                if (attribs.Length != 0 && !string.IsNullOrEmpty( ( attribs[0] as XmlRootAttribute ).ElementName ))
                    this.elementname = ( attribs[0] as XmlRootAttribute ).ElementName;
                else
                    this.elementname = type.Name;
            }
        }

        public object Load( XmlElement node )
        {
            // A "type" attribute decides on its own: a full-name match loads, and any other value
            // rejects the element even if its name matches. Without the attribute, the element
            // name must equal elementname.
            XmlAttribute t = node.Attributes["type"];
            if (t != null)
            {
                if (t.Value == type.FullName)
                {
                    return XmlConverter.XMLToObject(node, type);
                }
                else
                {
                    return null;
                }
            }
            else if (node.Name == elementname)
            {
                return XmlConverter.XMLToObject(node, type);
            }
            else return null;
        }

        public object LoadText( string xmltext )
        {
            return XmlConverter.XMLToObject(xmltext, type);
        }

        public XmlElement Save( object content )
        {
            // Requires the exact type, so an instance of a derived type yields null.
            if (content.GetType() == this.type)
            {
                return XmlConverter.ObjectToXMLElement(content, elementname, false);
            }
            else
                return null;
        }

        public string SaveText( object content )
        {
            // There is no type check here. Any child markup in the result throws
            // NotSupportedException, so inner XML "42" is returned while "<a>1</a>" is rejected.
            XmlElement node = XmlConverter.ObjectToXMLElement(content, elementname, false);
            if (node == null) return null;
            else
            {
                if (node.InnerXml.Contains( "<" )) throw new NotSupportedException( "complex objects cannot be serialized as default objects, Classes ar allowed if they only haven an XmlText member" );
                return node.InnerXml;
            }
        }

        #region IDynXMLSpecification Member

        bool IDynXMLSpecification.IsDefault
        {
            get { return IsDefault; }
        }

        public Type SerializedType
        {
            get { return this.type; }
        }

        #endregion
    }

    /// <summary>
    /// basic base clas for dynamic classes
    /// allows saving and loading of a class with unknown subelements
    /// as well as subelements of undetermined, but known types 
    ///
    /// the list of sections must be serializable.
    /// the member is calles objects
    /// that is because some serializers can not handle arbitrary lists
    /// </summary>
    public abstract class DynClass : IDynXML
    {
        /// <summary>
        /// Keeps elements no spec recognized, so DynXmlSave can write them back unchanged.
        /// </summary>
        protected List<XmlElement> m_unknown;
        /// <summary>
        /// Shared by MyText and IDynXML.xmltext, so the text XmlSerializer reads is what DynXmlLoad
        /// sees, and what DynXmlSave sets is what the serializer writes.
        /// </summary>
        string m_text;

        public DynClass()
        {
            m_unknown = new List<XmlElement>();
        }

        [XmlIgnore]
        abstract public System.Collections.IList dynobjects
        {
            get;
        }

        [XmlIgnore]
        abstract public IEnumerable<IDynXMLSpecification> specs
        {
            get;
        }

        /// <summary>
        /// The getter runs a full save and the setter a full load. The getter returns null when the
        /// content is written as text instead of elements.
        /// </summary>
        [XmlAnyElement]
        public XmlElement[] otherElements
        {
            get
            {
                // support for .Net-Serializer
                return DynXmlSave( this );
            }
            set
            {
                // support for .net-serializer
                DynXmlLoad( value, this );
            }
        }

        [XmlIgnore]
        IList<XmlElement> IDynXML.unknown
        {
            get { return m_unknown; }
        }

        [XmlIgnore]
        String IDynXML.xmltext
        {
            get
            {
                return m_text;
            }
            set
            {
                m_text = value;
            }
        }

        [XmlText]
        public String MyText
        {
            get { return m_text; }
            set { m_text = value; }
        }

        static public void DynXmlLoad( XmlElement[] values, IDynXML objects )
        {
            // Both lists are cleared first, so a load replaces earlier content rather than adding
            // to it.
            objects.unknown.Clear();
            objects.dynobjects.Clear();
            if (values != null)
            {
                foreach (XmlElement item in values)
                {
                    object newitem = null;
                    // Specs are tried in order, and the first non-null result wins.
                    foreach (var spec in objects.specs)
                    {
                        newitem = spec.Load( item );
                        if (newitem != null) break;
                    }
                    if (newitem == null)
                        objects.unknown.Add( item );
                    else
                        objects.dynobjects.Add( newitem );
                }
            }
            else if (!String.IsNullOrEmpty( objects.xmltext ))
            {
                // Checked only when text is present; two default specs throw
                // InvalidOperationException, and with none the text is ignored.
                IDynXMLSpecification defaultSpec = null;
                foreach (var spec in objects.specs)
                {
                    if (spec.IsDefault)
                    {
                        if (defaultSpec != null) throw new InvalidOperationException( "More than one default Member" );
                        defaultSpec = spec;
                    }
                }
                // default spec present - otherwise ignore
                if (defaultSpec != null)
                {
                    object newitem;
                    newitem = defaultSpec.LoadText( objects.xmltext );
                    if (newitem != null) objects.dynobjects.Add( newitem );
                }
            }
        }

        static public XmlElement[] DynXmlSave( IDynXML objects )
        {
            // Cleared first so text from an earlier load or save is not written alongside the
            // elements.
            objects.xmltext = null;
            List<XmlElement> elements = new List<XmlElement>();
            elements.AddRange( objects.unknown );
            // The text form applies only to exactly one object whose exact type is the default
            // spec's SerializedType.
            if (objects.dynobjects.Count == 1)
            {
                IDynXMLSpecification defaultSpec = null;
                foreach (var spec in objects.specs)
                {
                    if (spec.IsDefault)
                    {
                        if (defaultSpec != null) throw new InvalidOperationException( "More than one default Member" );
                        defaultSpec = spec;
                    }
                }
                if (defaultSpec != null)
                    if (defaultSpec.SerializedType == objects.dynobjects[0].GetType())
                    {
                        objects.xmltext = defaultSpec.SaveText( objects.dynobjects[0] );
                        return null;
                    }
            }
            // Every non-null element from every spec is added for each object, after the unknown
            // elements.
            foreach (var item in objects.dynobjects)
            {
                foreach (var spec in objects.specs)
                {
                    XmlElement node = spec.Save( item );
                    if (node != null) elements.Add( node );
                }
            }
            return elements.ToArray();
        }
    }
}
