/*
 * Turns an amount distribution into one that only occurs with a given probability.
 * EintrittsDistribution returns the amount's draw when the event occurs and 0 otherwise. Each
 * concrete factory hands its amount factory to BinomialFactory. That base class delegates control,
 * chart and amount creation to the amount factory, and in CreateDistribution it reads the
 * probability from the illustration through IBinomial. The four illustration classes each add
 * EintrittsWkt, starting at 1, and append the probability to the amount's HTML formula through
 * Formel.
 */
using System.Windows.Forms.DataVisualization.Charting;
using System.Xml.Serialization;
using Evdavik.Destiny;
using Risikoaggregation;

namespace Evdavik.Distribution
{
    /// <summary>
    /// Gives a draw of the amount with the occurrence probability, else 0. For Draw(niveau) the
    /// zero mass lies below the amounts, as for payments that are not negative.
    /// </summary>
    public class EintrittsDistribution : IDistribution
    {
        /// <summary>
        /// Distribution of the amount; it is drawn from only when the event occurs.
        /// </summary>
        private readonly IDistribution m_betrag;
        /// <summary>
        /// Occurrence probability. Draw and DrawLocked compare it with one generator number, and
        /// Draw(niveau) uses it as the share of levels that are mapped onto the amount.
        /// </summary>
        private readonly double m_wkt;

        public EintrittsDistribution(IDistribution betrag, double wkt)
        {
            m_betrag = betrag;
            m_wkt = wkt;
            // Every instance starts with the default generator; the public setter can replace it.
            Generator = Randomizer.GetDefaultGenerator();
        }

        public double Draw()
        {
            // A miss uses one number from Generator; a hit additionally draws from the amount's
            // own distribution.
            return Generator.NextDouble() < m_wkt ? m_betrag.Draw() : 0;
        }

        public double Draw(double niveau)
        {
            // Example with m_wkt = 0.2: every level below 0.8 gives 0, and niveau 0.9 becomes (0.9
            // - 0.8) / 0.2 = 0.5, so the upper fifth of levels is stretched over the amount's
            // whole level range.
            return niveau < 1 - m_wkt ? 0 : m_betrag.Draw((niveau - (1 - m_wkt)) / m_wkt);
        }

        public double DrawLocked()
        {
            // Locks the shared generator object for the occurrence test, and the amount is drawn
            // through its own DrawLocked.
            lock (Generator)
                return Generator.NextDouble() < m_wkt ? m_betrag.DrawLocked() : 0;
        }

        public Generator Generator { get; set; }
    }

    /// <summary>
    /// A factory of the amount's distribution, extended by an occurrence probability. Control and
    /// preview are those of the amount.
    /// </summary>
    public abstract class BinomialFactory : DistributionFactory
    {
        /// <summary>
        /// Amount factory; control, chart preview and the inner distribution all come from it.
        /// </summary>
        private readonly DistributionFactory m_betrag;

        protected BinomialFactory(string name, DistributionFactory betrag)
            : base(name)
        {
            m_betrag = betrag;
        }

        public override IDistributionControl CreateControl()
        {
            return m_betrag.CreateControl();
        }

        public override IDistribution CreateDistribution(Illustration fd)
        {
            // The cast requires an illustration that implements IBinomial, as the four
            // illustration classes below do. The same illustration also parameterises the amount.
            return new EintrittsDistribution(m_betrag.CreateDistribution(fd), ((IBinomial)fd).EintrittsWkt);
        }

        public override Series SchemeChart(Illustration parameter)
        {
            return m_betrag.SchemeChart(parameter);
        }

        /// <summary>
        /// The amount's formula followed by the probability, inside the html tags where there are.
        /// </summary>
        public static string Formel(string betrag, double wkt)
        {
            // Example: wkt 0.25 gives " p=25%" and 0.125 gives " p=12.5%".
            string p = string.Format(" p={0:0.#%}", wkt);
            // 7 is the length of "</html>", so "<html>x</html>" becomes "<html>x p=25%</html>";
            // text without that ending gets p appended.
            return betrag.EndsWith("</html>") ? betrag.Insert(betrag.Length - 7, p) : betrag + p;
        }
    }

    /// <summary>
    /// The attribute key matches the name passed to the base constructor; the other three factories
    /// follow the same pattern.
    /// </summary>
    [DistributionAttribute("fixbinomial")]
    public class Binomial : BinomialFactory
    {
        public Binomial()
            : base("fixbinomial", new Fix())
        { }
        public override Illustration CreateIllustration()
        {
            return new IllustrateFixBinomial() { Name = this.Name };
        }
    }

    [DistributionAttribute("uniformbinomial")]
    public class BinomialUniform : BinomialFactory
    {
        public BinomialUniform()
            : base("uniformbinomial", new GleichverteilungInterval())
        { }
        public override Illustration CreateIllustration()
        {
            // Besides the name, this illustration sets its interval flag.
            return new IllustrateUniformBinomial() { Name = this.Name, interval = true };
        }
    }

    [DistributionAttribute("dreieckbinomial")]
    public class BinomialDreieck : BinomialFactory
    {
        public BinomialDreieck()
            : base("dreieckbinomial", new Dreiecksverteilung())
        { }
        public override Illustration CreateIllustration()
        {
            return new IllustrateDreieckBinomial() { Name = this.Name };
        }
    }

    [DistributionAttribute("normalbinomial")]
    public class BinomialNormal : BinomialFactory
    {
        public BinomialNormal()
            : base("normalbinomial", new Normalverteilung())
        { }
        public override Illustration CreateIllustration()
        {
            return new IllustrateNormalBinomial() { Name = this.Name };
        }
    }

    [XmlType("FixBinomial")]
    public class IllustrateFixBinomial : IllustrateFix, IBinomial
    {
        /// <summary>
        /// Starts at 1, so a new illustration describes an amount with full occurrence probability.
        /// </summary>
        private double m_wkt = 1;
        public double EintrittsWkt
        {
            get { return m_wkt; }
            // Notifies only on a real change, so assigning the current value raises nothing.
            set { if (m_wkt != value) { m_wkt = value; OnPropertyChanged("EintrittsWkt"); } }
        }
        public override string HtmlFormula()
        {
            // The base formula plus " p=..." from Formel; the three classes below repeat this
            // pattern for their own amount type.
            return BinomialFactory.Formel(base.HtmlFormula(), EintrittsWkt);
        }
    }

    [XmlType("UniformBinomial")]
    public class IllustrateUniformBinomial : IllustrateUniform, IBinomial
    {
        private double m_wkt = 1;
        public double EintrittsWkt
        {
            get { return m_wkt; }
            set { if (m_wkt != value) { m_wkt = value; OnPropertyChanged("EintrittsWkt"); } }
        }
        public override string HtmlFormula()
        {
            return BinomialFactory.Formel(base.HtmlFormula(), EintrittsWkt);
        }
    }

    [XmlType("TriangularBinomial")]
    public class IllustrateDreieckBinomial : IllustrateDreieck, IBinomial
    {
        private double m_wkt = 1;
        public double EintrittsWkt
        {
            get { return m_wkt; }
            set { if (m_wkt != value) { m_wkt = value; OnPropertyChanged("EintrittsWkt"); } }
        }
        public override string HtmlFormula()
        {
            return BinomialFactory.Formel(base.HtmlFormula(), EintrittsWkt);
        }
    }

    [XmlType("NormalBinomial")]
    public class IllustrateNormalBinomial : IllustrateNormal, IBinomial
    {
        private double m_wkt = 1;
        public double EintrittsWkt
        {
            get { return m_wkt; }
            set { if (m_wkt != value) { m_wkt = value; OnPropertyChanged("EintrittsWkt"); } }
        }
        public override string HtmlFormula()
        {
            return BinomialFactory.Formel(base.HtmlFormula(), EintrittsWkt);
        }
    }
}
