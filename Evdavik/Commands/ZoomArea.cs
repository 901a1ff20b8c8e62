/*
 * Stores a named rectangle for a zoom position that can be saved as XML. The rectangle itself is
 * skipped by XmlSerializer and written instead as X, Y, W and H attributes next to Name.
 */
using System.Drawing;

using System.Xml.Serialization;

namespace Evdavik.Commands
{
    public class ZoomArea
    {
        private string m_name;
        private RectangleF m_rect;
        [XmlAttribute]
        public string Name
        {
            get { return m_name; }
            set { m_name = value; }
        }
        [XmlIgnore]
        public RectangleF Rect
        {
            get { return m_rect; }
            set { m_rect = value; }
        }
        public ZoomArea()
        {
        }
        public ZoomArea(RectangleF rect)
        {
            m_rect = rect;
        }
        public ZoomArea(string name, RectangleF rect)
        {
            m_name = name;
            m_rect = rect;
        }
        /// <summary>
        /// RectangleF is a struct held in a field, so these setters change m_rect in place, which
        /// lets deserialization fill it one attribute at a time.
        /// </summary>
        [XmlAttribute]
        public float X
        {
            get { return m_rect.X; }
            set { m_rect.X = value; }
        }
        [XmlAttribute]
        public float Y
        {
            get { return m_rect.Y; }
            set { m_rect.Y = value; }
        }
        [XmlAttribute("W")]
        public float Width
        {
            get { return m_rect.Width; }
            set { m_rect.Width = value; }
        }
        [XmlAttribute("H")]
        public float Height
        {
            get { return m_rect.Height; }
            set { m_rect.Height = value; }
        }
    }
}
