using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms.DataVisualization.Charting;
using Evdavik.Destiny;
using Evdavik.DynXML;

namespace Evdavik.Distribution
{
    /// <summary>
    /// Schlüssel, unter dem eine Fabrik registriert wird.
    /// </summary>
    [AttributeUsage(AttributeTargets.Class)]
    public class DistributionAttribute : Attribute
    {
        private string m_key;

        public DistributionAttribute(string key)
        {
            m_key = key;
        }

        public string Key
        {
            get { return m_key; }
        }
    }

    /// <summary>
    /// Erzeugt zu einer Verteilungsart die Illustration, das Eingabefeld, die Verteilung für die
    /// Simulation und die Vorschau.
    /// </summary>
    public abstract class DistributionFactory
    {
        private string m_name;

        protected DistributionFactory(string name)
        {
            m_name = name;
        }

        public string Name
        {
            get { return m_name; }
        }

        public abstract Illustration CreateIllustration();

        public virtual IDistributionControl CreateControl()
        {
            return null;
        }

        public abstract IDistribution CreateDistribution(Illustration fd);

        public virtual IAllocator CreateAllocator(Illustration fd)
        {
            return new GenericAllocator(CreateDistribution(fd));
        }

        /// <summary>
        /// Vorschau der Dichte; null, wo keine gezeichnet wird.
        /// </summary>
        public virtual Series SchemeChart(Illustration parameter)
        {
            return null;
        }
    }

    /// <summary>
    /// Die registrierten Fabriken, nach Schlüssel ohne Beachtung der Groß-/Kleinschreibung.
    /// </summary>
    public static class Distributions
    {
        private static List<DistributionFactory> s_registered = new List<DistributionFactory>();

        /// <summary>
        /// Eine zweite Fabrik unter demselben Schlüssel ersetzt die erste an deren Platz.
        /// </summary>
        public static void Register(DistributionFactory factory)
        {
            int i = s_registered.FindIndex(x => string.Compare(x.Name, factory.Name, true) == 0);
            if (i < 0) s_registered.Add(factory);
            else s_registered[i] = factory;
        }

        public static IList<DistributionFactory> Registered
        {
            get { return s_registered.AsReadOnly(); }
        }

        public static DistributionFactory GetSafe(string key)
        {
            return s_registered.FirstOrDefault(x => string.Compare(x.Name, key, true) == 0);
        }

        /// <summary>
        /// Je Illustrationstyp der registrierten Fabriken eine Spezifikation für DynXML.
        /// </summary>
        public static IEnumerable<IDynXMLSpecification> XMLSpecifications
        {
            get
            {
                return s_registered.Select(f => f.CreateIllustration().GetType()).Distinct()
                    .Select(t => (IDynXMLSpecification)new UniversalSpec(t)).ToList();
            }
        }
    }
}
