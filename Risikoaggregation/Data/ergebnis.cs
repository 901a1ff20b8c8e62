/*
 * Summarizes simulated result vectors. ergebnis computes the mean, the population standard
 * deviation and interpolated quantiles at the levels in Quantile. simulergebnisse bundles several
 * such results and histograms, and derives risk capital and its return from the after-tax profit
 * quantiles. Quantil stores each level, value and distance from the mean as floats, written as XML
 * attributes.
 */
using System;
using System.Linq;
using System.Xml.Serialization;

namespace Risikoaggregation.Data
{
    public class Quantil
    {
        [XmlAttribute]
        public float alpha { get; set; }
        [XmlAttribute]
        public float quantil { get; set; }
        [XmlAttribute]
        public float VaR { get; set; }
        public static Quantil Empty { get { return m_empty; } }


        public Quantil()
        {
        }
        public Quantil(float alpha, float quantil, float var)
        {
            this.alpha = alpha;
            this.quantil = quantil;
            this.VaR = var;
        }
        /// <summary>
        /// One shared instance with level 0 and NaN values; its setters are public, so changing it
        /// changes it for every caller of Empty.
        /// </summary>
        protected static Quantil m_empty = new Quantil(0f, float.NaN, float.NaN);
    }
    /// <summary>
    /// Mean, standard deviation and quantiles of one simulated vector. The vector is copied for
    /// sorting and not kept.
    /// </summary>
    public class ergebnis
    {
        /// <summary>
        /// Read at each ergebnis construction, so a change affects only results built afterwards;
        /// the indexer finds only levels present then.
        /// </summary>
        public static double[] Quantile = { 0.01, 0.05, 0.95, 0.99 };
        public static double DefaultQuantil = 0.05;

        public double mw { get; set; }
        public double mwabw { get; set; }
        [XmlElement("Quantil")]
        public Quantil[] Quantils { get; set; }

        public ergebnis()
        {
        }
        public ergebnis(double[] werte)
        {
            double[] sortiert = (double[])werte.Clone();
            Array.Sort(sortiert);
            int n = sortiert.Length;
            mw = n > 0 ? sortiert.Average() : double.NaN;
            // Population deviation (divides by n, not n-1); empty input gives NaN for both.
            mwabw = n > 0 ? Math.Sqrt(sortiert.Sum(x => (x - mw) * (x - mw)) / n) : double.NaN;
            Quantils = Quantile.Select(alpha =>
            {
                double q = double.NaN;
                if (n > 0)
                {
                    // lineare Interpolation zwischen den benachbarten Werten
                    double pos = alpha * (n - 1);
                    int i = (int)Math.Floor(pos);
                    // Example n=100, alpha 0.05: pos 4.95, i 4, q = s[4] + 0.95*(s[5]-s[4]). With
                    // n=1, i+1 is not below n, so q is the single value.
                    q = i + 1 < n ? sortiert[i] + (pos - i) * (sortiert[i + 1] - sortiert[i]) : sortiert[n - 1];
                }
                // VaR is mean minus quantile, e.g. mean 10 and quantile -5 give 15.
                return new Quantil((float)alpha, (float)q, (float)(mw - q));
            }).ToArray();
        }
        /// <summary>
        /// The quantile of the level alpha, or null when none was computed for it.
        /// </summary>
        public Quantil this[float alpha]
        {
            // The tolerance absorbs float rounding of the stored level; null Quantils, as after
            // the parameterless constructor, also yields null.
            get { return Quantils?.FirstOrDefault(x => Math.Abs(x.alpha - alpha) < 1e-5f); }
        }
    }
    public class simulergebnisse
    {
        public ergebnis Einnahmen { get; set; }
        public ergebnis Ausgaben { get; set; }

        public ergebnis GewinnVorSteuern { get; set; }
        public ergebnis GewinnNachSteuern { get; set; }
        public ergebnis EBIT { get; set; }
        public ergebnis Rendite { get; set; }

        public ergebnis EKQ { get; set; }
        public ergebnis ROCE { get; set; }

        public double verlustwahrscheinlickeit { get; set; }
        public double EKVerlustWkt { get; set; }
        public double Bestandsgefährdung { get; set; }

        public verteilung VEinnahmen { get; set; }
        public verteilung VAusgaben { get; set; }
        public verteilung VGewinn { get; set; }
        public verteilung VRendite { get; set; }
        public simulergebnisse()
        {

        }
        /// <summary>
        /// Example mean 10, quantile -5: UseDVar gives 15, otherwise 5; a quantile of 3 without
        /// UseDVar gives max(0,-3)=0. NaN when the level is not among the computed quantiles.
        /// </summary>
        public double RAC(double alpha, bool UseDVar)
        {
            if (GewinnNachSteuern[(float)alpha] != null)
            {
                if (UseDVar)
                    return Math.Max(0,GewinnNachSteuern.mw - GewinnNachSteuern[(float)alpha].quantil);
                else
                    return Math.Max(0, -GewinnNachSteuern[(float)alpha].quantil);
            }
            else
                return double.NaN;
        }
        /// <summary>
        /// A RAC of 0 makes this a division by zero, giving an infinity or NaN rather than an
        /// exception.
        /// </summary>
        public double RORAC(float alpha, bool UseDVar)
        {
            return GewinnNachSteuern.mw / RAC(alpha, UseDVar);
        }

    }

    public class Total
    {
        public double Mittelwert { get; set; }
        public double Standardabweichung { get; set; }
        public double Quantil { get; set; }

    }
}
