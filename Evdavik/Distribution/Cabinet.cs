/*
 * Holds a set of named distribution parameter objects and records which one is picked, with "fix"
 * as the default. When the picked entry is a lone "fix" entry and no unmapped XML is present, XML
 * serialization writes only the number as the element's text. Otherwise DynClass writes the
 * entries through the IDynXML members. Callers resolve the picked name to a factory in
 * Distributions and build allocators or distributions from the picked parameters. Changes surface
 * as "Picked" and "Distribution" notifications.
 */
using System;
using System.ComponentModel;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Xml;
using System.Xml.Serialization;
using Evdavik.DynXML;
using Evdavik.Destiny;
using System.Collections;

namespace Evdavik.Distribution
{
    [TypeConverter(typeof(CabinetConverter))]
    [Editor("DistributionApplication.CabinetUITypeEditor", "UITypeEditor")]
    public class Cabinet : IDynXML, INotifyPropertyChanged
    {
        /// <summary>
        /// XML elements that DynXML loading did not map; any entry here turns off the text-only
        /// form.
        /// </summary>
        protected List<XmlElement> m_unknown;
        /// <summary>
        /// Element text. In the text-only form it carries the fixed value, and the otherElements
        /// getter overwrites it during serialization.
        /// </summary>
        private string m_text;
        /// <summary>
        /// Null here is read as "fix" by Picked.
        /// </summary>
        private string m_picked;
        /// <summary>
        /// At most one parameter object per name, matched case-insensitively by GetIllustration and
        /// SetIllustration. It is exposed to DynXML as dynobjects.
        /// </summary>
        private BindingList<Illustration> m_distributions;

        public event PropertyChangedEventHandler PropertyChanged;

        public Cabinet()
        {
            this.m_unknown = new List<XmlElement>();
            m_distributions = new BindingList<Illustration>();
            m_distributions.ListChanged += new ListChangedEventHandler(m_distributions_ListChanged);
        }

        /// <summary>
        /// Only ItemChanged raises "Distribution", which includes a replacement made by
        /// SetIllustration. Adds, removes and resets stay silent.
        /// </summary>
        void m_distributions_ListChanged(object sender, ListChangedEventArgs e)
        {
            if (e.ListChangedType == ListChangedType.ItemChanged)
            {
                OnPropertyChanged("Distribution");
            }
        }

        [XmlAnyElement]
        public XmlElement[] otherElements
        {
            get
            {
                // The text-only form needs no unmapped elements and exactly one entry, with "fix"
                // picked.
                if (m_unknown.Count == 0 && m_distributions.Count == 1 &&
                    Picked == "fix")
                {
                    if (m_distributions[0] is IllustrateFix)
                    {
                        // The value is written with the invariant culture so it parses back the
                        // same way regardless of the user's locale.
                        this.m_text = 
                            (m_distributions[0] as IllustrateFix).hoehe.ToString(
                            System.Globalization.NumberFormatInfo.InvariantInfo);
                        // Returning null writes no child elements. Together with _Picked returning
                        // null, only the number remains as the element's text.
                        return null;
                    }
                }
                return DynClass.DynXmlSave(this);
            }
            set
            {
                // A null value with non-empty text marks an element read in the text-only form.
                if (value == null && !string.IsNullOrEmpty(this.m_text))
                {
                    // The FixedValue setter switches Picked to "fix" first. The clears that follow
                    // then drop every entry, so only the entry added below remains.
                    this.FixedValue = 0.0;
                    m_distributions.Clear();
                    m_unknown.Clear();
                    double d;
                    // Input such as "12.5" gives hoehe 12.5. A failed parse leaves d at 0.0.
                    double.TryParse(m_text, System.Globalization.NumberStyles.Float, System.Globalization.NumberFormatInfo.InvariantInfo, out d);
                    m_distributions.Add(new IllustrateFix()
                    {
                        Name = "fix",
                        hoehe = d
                    });
                }
                else
                    DynClass.DynXmlLoad(value, this);
            }
        }

        [XmlIgnore]
        IList<XmlElement> IDynXML.unknown
        {
            get
            {
                return m_unknown;
            }
        }

        [XmlIgnore]
        string IDynXML.xmltext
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
        public string MyText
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

        public override string ToString()
        {
            return new CabinetConverter().ConvertToString(this);
        }

        [XmlIgnore]
        IEnumerable<IDynXMLSpecification> IDynXML.specs
        {
            get
            {
                return Distributions.XMLSpecifications;
            }
        }

        [XmlIgnore]
        IList IDynXML.dynobjects
        {
            get
            {
                return m_distributions;
            }
        }

        
        [XmlElement("Picked")]
        public string _Picked
        {
            get
            {
                // This mirrors the text-only test in otherElements, so the Picked element is left
                // out exactly when the value goes into the text.
                if (m_unknown.Count == 0 && m_distributions.Count == 1)
                    if (m_picked == "fix")
                        return null;
                return m_picked;
            }
            set
            {
                // When the Picked element is missing but text was read, the entry is marked "fix"
                // so the text is treated as a fixed value.
                m_picked = value;
                if (m_picked == null && !string.IsNullOrEmpty(this.m_text))
                    m_picked = "fix";
            }
        }
        [XmlIgnore]
        public string Picked
        {
            get
            {

                // An unset pick falls back to "fix".
                if (m_picked == null) return "fix";
                return m_picked;
            }
            set
            {
                if (m_picked != value)
                {
                    m_picked = value;
                    this.OnPropertyChanged("Picked");
                }
            }
        }

        protected void OnPropertyChanged(string name)
        {
            if (PropertyChanged != null)
                PropertyChanged(this, new PropertyChangedEventArgs(name));
        }

        [XmlIgnore]
        public DistributionFactory PickedFactory
        {
            get
            {
                return Distributions.GetSafe(Picked);
            }
        }

        [XmlIgnore]
        public Illustration PickedIllustration
        {
            get
            {
                return GetIllustration(Picked, true);
            }
        }

        /// <summary>
        /// The lookup by name ignores case. When CreateIfNecessary is set and nothing matches, the
        /// entry is made by the named factory, added to the list and subscribed so its edits can
        /// raise "Distribution". An unknown name throws.
        /// </summary>
        public Illustration GetIllustration(string name, bool CreateIfNecessary)
        {
            Illustration result = m_distributions.Where(x => 0 == string.Compare(name, x.Name, true)).FirstOrDefault();
            if (result == null && CreateIfNecessary)
            {
                DistributionFactory f = Distributions.GetSafe(name);
                if (f == null)
                    throw new InvalidOperationException(
                        string.Format("Distribution '{0}' not found", name));
                result = f.CreateIllustration();
                m_distributions.Add(result);
                if (result != null)
                    result.PropertyChanged += 
                        new PropertyChangedEventHandler(Illustration_PropertyChanged);
            }
            return result;
        }

        public void SetIllustration(Illustration ill)
        {
            // This replaces the first entry whose name matches ignoring case, or appends the entry
            // if none matches.
            for (var i = 0; i < m_distributions.Count; i++)
                if (string.Compare(m_distributions[i].Name, ill.Name, true) == 0)
                {
                    m_distributions[i] = ill;
                    return;
                }
            m_distributions.Add(ill);
        }

        void Illustration_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            // Edits to entries that are not picked raise nothing.
            if (sender == GetIllustration(Picked, false))
                OnPropertyChanged("Distribution");
        }

        /// <summary>
        /// The picked factory receives the picked parameters, and those parameters are created
        /// first if absent.
        /// </summary>
        public IAllocator CreateAllocator()
        {
            return PickedFactory.CreateAllocator(this.PickedIllustration);
        }

        public IDistribution CreateDistribution()
        {
            return PickedFactory.CreateDistribution(this.PickedIllustration);
        }

        [XmlIgnore]
        public bool IsFix
        {
            get
            {
                return this.Picked == "fix";
            }
        }

        [XmlIgnore]
        public double FixedValue
        {
            get
            {
                return (this.PickedIllustration as IllustrateFix).hoehe;
            }
            set
            {
                // Setting Picked first makes PickedIllustration resolve the "fix" entry, creating
                // it through its factory if needed.
                this.Picked = "fix";
                (this.PickedIllustration as IllustrateFix).hoehe = value;
            }
        }
    }

    public static class CabinetExtension
    {
        public static bool IsNullOrEmpty(this Cabinet c)
        {
            if (c == null) return true;
            // A fixed value of exactly 0.0 counts as empty, just like a null cabinet.
            if (c.IsFix && c.FixedValue == 0.0) return true;
            return false;
        }
    }
}
