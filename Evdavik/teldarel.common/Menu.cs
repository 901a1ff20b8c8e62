using System.Xml.Serialization;

namespace teldarel.common
{
    /// <summary>
    /// Ein Menü aus Verweisen auf Dokumente oder Webseiten (z.B. das Informationsmenü), aus der
    /// Konfiguration gelesen.
    /// </summary>
    [XmlRoot("menu")]
    public class menu
    {
        [XmlElement("item")]
        public menuitem[] items;
    }

    public class menuitem
    {
        [XmlAttribute]
        public string titel;
        [XmlAttribute]
        public string link;
    }
}
