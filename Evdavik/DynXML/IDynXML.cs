using System.Collections.Generic;
using System.Xml;
using System.Collections;

namespace Evdavik.DynXML
{
    /// <summary>
    /// Schnittstelle für alle klassen und Datentypen, die Dynxml-Daten aufnehmen
    /// </summary>
    public interface IDynXML
    {
        /// <summary>
        /// Eine Liste alles "unbekannten" Nodes im XML-Doc.
        /// </summary>
        IList<XmlElement> unknown { get; }
        /// <summary>
        /// Eine Liste alle geladenen Objekte
        /// </summary>
        IList dynobjects { get; }
        /// <summary>
        /// die Liste der Speifikationshandler
        /// </summary>
        IEnumerable<IDynXMLSpecification> specs { get; }
        /// <summary>
        /// Zugriff auf den Originaltext der XML und Laden des Textes.
        /// </summary>
        string xmltext { get; set; }
        
    }
}
