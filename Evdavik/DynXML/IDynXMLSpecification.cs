using System;
using System.Xml;

namespace Evdavik.DynXML
{
    /// <summary>
    /// A handler that converts one serialized type to and from XML elements or XML text.
    /// </summary>
    public interface IDynXMLSpecification
    {
        // holt den Typ und generiert ein Objekt
        object Load(XmlElement node);
        // erzeugt ein Xml-Element und liefert es zurück
        XmlElement Save(object content);
        // ob diese Spezifikation die vom xml-Schema festgelegte ist.
        bool IsDefault { get; }
        // erzeugt ein Objekt aus dem Xml-Text
        object LoadText(string xmltext);
        // erzeugt einen Xml-Text aus dem Objekt
        string SaveText(object content);
        // den Typ des serialisierten Objektes
        Type SerializedType { get; }
    }
}
