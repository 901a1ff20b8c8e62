/*
 * xUnit tests for the Destiny random engine and the sparse correlation matrix. They check sample
 * means and quantiles of the distributions, the normal density, distribution and quantile
 * functions, and how DestinyLife registers dispensers and draws them over loops and periods. They
 * also check the binary file DestinyLifeSaving writes and an XML round trip of SparseMatrix.
 * Sampling tests feed a seeded generator so their means repeat from run to run, except where a
 * distribution keeps its default generator.
 */
using System;
using System.CodeDom.Compiler;
using System.IO;
using System.Linq;
using System.Xml.Serialization;
using Evdavik.Destiny;
using Evdavik.Matrix;
using Xunit;
using D = Evdavik.Destiny.Destiny;

namespace Evdavik.Tests
{
    public class DestinyTests
    {
        /// <summary>
        /// Generator whose NextDouble comes from System.Random with a fixed seed, so each run sees
        /// the same sequence.
        /// </summary>
        class Seeded : Generator
        {
            readonly Random r;
            public Seeded(int seed) { r = new Random(seed); }
            public override double NextDouble() { return r.NextDouble(); }
        }

        /// <summary>
        /// Sample mean of n draws; n of 0 would give 0/0, which is NaN in double arithmetic.
        /// </summary>
        static double Mean(IDistribution d, int n)
        {
            double s = 0;
            for (int i = 0; i < n; i++) s += d.Draw();
            return s / n;
        }

        // E7: each distribution draws from its law
        [Fact]
        public void DistributionsDrawFromTheirLaw()
        {
            // One generator feeds every seeded distribution below in turn, so each sample depends
            // on how many values the earlier lines consumed; reordering the asserts changes the
            // samples.
            var g = new Seeded(7);
            Assert.InRange(Mean(new NormalDistribution { Mu = 10, Sigma = 2, Generator = g }, 20000), 9.9, 10.1);
            Assert.InRange(Mean(new LogNormalDistribution(5, 1) { Generator = g }, 20000), 4.95, 5.05);
            // The asserted mean of 0.5 means the first argument acts as a rate: 1/2.
            Assert.InRange(Mean(new ExponentialDistribution(2, g), 20000), 0.48, 0.52);
            // The expected mean of 3.5 is also what Draw(0.5) returns for these arguments in
            // DrawAtLevelGivesQuantile.
            Assert.InRange(Mean(new SchadensverteilungIntervall(2, 3) { Generator = g }, 20000), 3.47, 3.53);
            // The mean of a triangular law is (min+mode+max)/3 = (10+20+60)/3 = 30.
            Assert.InRange(Mean(new TriangularDistribution(10, 20, 60) { Generator = g }, 20000), 29.5, 30.5);
            Assert.InRange(Mean(new MetaNormalDistribution(new Constant(10), new SchadensverteilungIntervall(1, 2)) { Generator = g }, 20000), 9.9, 10.1);
            Assert.InRange(Mean(new MetaParetoNormalDistribution(new Constant(100), new Constant(10), new Constant(3), new Constant(0.05)) { Generator = g }, 20000), 99.8, 100.6);
            // Poisson count of single losses of 1 (shared default generator: wide tolerance)
            Assert.InRange(Mean(new SchadensverteilungEintrittPoisson(new Constant(1), 4), 20000), 3.9, 4.1);
            // Each event is a loss of 1, so the sum counts events with mean 1200; sd
            // sqrt(1200)≈34.6 over 2000 draws gives a standard error near 0.77, and the ±4 band is
            // about five of those.
            Assert.InRange(Mean(new SchadensverteilungEintrittPoisson(new Constant(1), 1200), 2000), 1196, 1204);
            // A fractional rate below 1 must still give the right mean count, mostly zeros.
            Assert.InRange(Mean(new SchadensverteilungEintrittPoisson(new Constant(1), 0.3), 20000), 0.28, 0.32);
        }

        // Draw(p) gives the quantile; Constant gives its value
        [Fact]
        public void DrawAtLevelGivesQuantile()
        {
            // The quantile of N(10,2) at 0.975 is 10 + 2·1.959964 ≈ 13.92.
            Assert.Equal(10 + 2 * 1.959964, new NormalDistribution { Mu = 10, Sigma = 2 }.Draw(0.975), 4);
            Assert.Equal(3.5, new SchadensverteilungIntervall(2, 3).Draw(0.5), 10);
            // The CDF at the mode is (20−10)/(60−10) = 0.2, so level 0.2 must land exactly on 20,
            // with 0 and 1 on the ends.
            var t = new TriangularDistribution(10, 20, 60);
            Assert.Equal(10, t.Draw(0), 10);
            Assert.Equal(20, t.Draw(0.2), 10);
            Assert.Equal(60, t.Draw(1), 10);
            // A degenerate triangle with all three points equal must return that point rather than
            // divide by a zero width.
            Assert.Equal(5, new TriangularDistribution(5, 5, 5).Draw(0.3), 10);
            // The quantile at 0.5 is the center, nearly equal values on either side of 0.95 show
            // no jump, and far out the tail exceeds the plain normal quantile.
            var pn = new SchadensverteilungParetoNormal(100, 10, 3, 0.05);
            Assert.Equal(100, pn.Draw(0.5), 4);
            Assert.Equal(pn.Draw(0.95), pn.Draw(0.950001), 2);
            Assert.True(pn.Draw(0.9999) > 100 + 10 * norm.qnorm(0.9999));
            Assert.Equal(7.5, new Constant(7.5).Draw());
            Assert.Equal(0, Constant.Zero.Draw(0.3));
            // A zero sigma makes Create return a Constant instead of a normal law.
            Assert.IsType<Constant>(NormalDistribution.Create(4, 0));
        }

        [Fact]
        public void NormalFunctionsAtKnownPoints()
        {
            // dnorm(0) is 1/sqrt(2π); pnorm(12.16, 20, 4) standardizes to (12.16−20)/4 = −1.96.
            Assert.Equal(0.398942280, norm.dnorm(0), 8);
            Assert.Equal(0.975002105, norm.pnorm(1.96), 8);
            Assert.Equal(0.024997895, norm.pnorm(12.16, 20, 4), 8);
            Assert.Equal(1.959963985, norm.qnorm(0.975), 6);
            Assert.Equal(-1.959963985, norm.qnorm(0.025), 6);
            // qnorm and pnorm must invert each other to six relative digits, down to p = 1e-10.
            foreach (double p in new[] { 0.3, 0.01, 1e-10 })
                Assert.Equal(1, norm.pnorm(norm.qnorm(p)) / p, 6);
            // extreme tails
            Assert.InRange(norm.qnorm(1 - 2.2e-16), 8.0, 8.3);
            // Probabilities this close to 0 or 1 must give finite, symmetric quantiles near ±8.
            Assert.InRange(norm.qnorm(2.2e-16), -8.3, -8.0);
        }

        // E8: engine registered, started, drawn over loops and periods, dumped
        [Fact]
        public void DestinyDrawsOverLoopsAndPeriods()
        {
            // RegisterD hands out indices in registration order: Umsatz 0, Zins 1, Schaden 2, the
            // unnamed one 3, Produkt 4.
            var d = new DestinyLife();
            int umsatz = d.RegisterD(new NormalDistribution { Mu = 100, Sigma = 10, Generator = new Seeded(1) }, new D.Drawing(D.DrawingType.PerPeriod), "Umsatz");
            int zins = d.RegisterD(new Constant(3), new D.Drawing(D.DrawingType.PerLoop), "Zins");
            int schaden = d.RegisterD(new SchadensverteilungEintrittPoisson(new Constant(2), 3), new D.Drawing(D.DrawingType.PerPeriod), "Schaden");
            // Registered without a drawing or a name; FindByIndex then reports it as "#3".
            int ohne = d.RegisterD(new SchadensverteilungIntervall(0, 1));
            // The product refers to dispensers by index, so both factors must already be
            // registered (see IndexedProductRejectsUnregisteredDispenser); the dump shows it as
            // [0]*[1].
            var prod = new SchadensverteilungMultiplikativIndexed(d.GetDispenser(umsatz), d.GetDispenser(zins));
            int produkt = d.RegisterD(prod, new D.Drawing(D.DrawingType.PerPeriod), "Produkt");
            // Find ignores case: "UMSATZ" finds "Umsatz".
            Assert.Equal(0, d.Find("UMSATZ"));
            Assert.Equal("#3", d.FindByIndex(ohne));
            // Groups are keyed by the lowercase name; putting "zins" in group "fix" makes
            // GetDispenser("fix") return just Zins.
            d.Groups.items["zins"] = new DispenserItem { group = "fix" };
            Assert.Equal(new[] { "Zins" }, d.GetDispenser("fix").Select(x => x.name));

            // Start takes the loop and period counts the loops below use: 2 loops of 3 periods.
            d.Start(2, 3);
            var rp = new RandomParameter(0);
            d.CreateDispensation(rp, rp, 3);
            var umsaetze = new System.Collections.Generic.List<double>();
            for (int loop = 0; loop < 2; loop++)
            {
                // Period is reset to 0 before StartLoop, since the inner loop left it at 3.
                rp.Period = 0;
                d.StartLoop(rp);
                for (rp.Period = 0; rp.Period < 3; rp.Period++)
                {
                    d.StartPeriod(rp);
                    umsaetze.Add(rp[umsatz]);
                    Assert.Equal(3, rp[zins]);
                    // Each Poisson event adds a loss of Constant(2), so any sum is even.
                    Assert.Equal(0, rp[schaden] % 2);
                    Assert.InRange(rp[ohne], 0, 1);
                    // Produkt must equal Umsatz times the constant Zins of 3 in the same period.
                    Assert.Equal(rp[umsatz] * 3, rp[produkt], 8);
                }
            }
            // Umsatz is drawn per period, so 2 loops × 3 periods give 6 different values.
            Assert.Equal(6, umsaetze.Distinct().Count());
            Assert.InRange(umsaetze.Min(), 50, 150);
            Assert.True(d.GetDispenser(zins).IsConst);

            // Dump writes through an IndentedTextWriter; the text lists each dispenser with its
            // index, name and drawing type.
            var sw = new StringWriter();
            d.Dump(new IndentedTextWriter(sw));
            string dump = sw.ToString();
            Assert.Contains("#1: Zins; Ziehung: per Loop", dump);
            Assert.Contains("#0: Umsatz; Ziehung: per Period", dump);
            Assert.Contains("Poisson-Eintrittswahrscheinlichkeit", dump);
            Assert.Contains("[0]*[1]", dump);
        }

        // PerPeriod generations followed by PerPeriodDistinct ranges: each range only in its periods
        [Fact]
        public void DestinyDrawsDistinctRangesOnlyInTheirPeriods()
        {
            var d = new DestinyLife();
            // The base generation gives 1 in every period, while the two distinct ranges cover
            // periods 0–1 with 5 and period 2 with 7, so each range replaces the base value within
            // its own periods.
            int x = d.RegisterD(new Constant(1), new D.Drawing(D.DrawingType.PerPeriod), "x");
            d.GetDispenser(x).AddSchaden(new Constant(5), AllocationType.Drawing, new D.Drawing(D.DrawingType.PerPeriodDistinct) { fromperiod = 0, toperiod = 1 });
            d.GetDispenser(x).AddSchaden(new Constant(7), AllocationType.Drawing, new D.Drawing(D.DrawingType.PerPeriodDistinct) { fromperiod = 2, toperiod = 2 });
            d.Start(1, 3);
            var rp = new RandomParameter(0);
            d.CreateDispensation(rp, rp, 3);
            d.StartLoop(rp);
            var werte = new double[3];
            for (rp.Period = 0; rp.Period < 3; rp.Period++) { d.StartPeriod(rp); werte[rp.Period] = rp[x]; }
            Assert.Equal(new double[] { 5, 5, 7 }, werte);
        }

        [Fact]
        public void IndexedProductRejectsUnregisteredDispenser()
        {
            // A dispenser built directly, not through RegisterD, has index −1, and the indexed
            // product refuses it.
            var frei = new D.Dispenser("frei", new Constant(1), AllocationType.Drawing, new D.Drawing(D.DrawingType.PerPeriod));
            Assert.Equal(-1, frei.Index);
            Assert.Throws<ArgumentException>(() => new SchadensverteilungMultiplikativIndexed(frei, frei));
        }

        [Fact]
        public void DestinyLifeSavingWritesNumberFile()
        {
            // The layout asserted below is 2 header bytes, then loops × periods × dispensers
            // doubles: 2 + 2·3·2·8 = 98 bytes.
            string file = Path.GetTempFileName();
            try
            {
                var d = new DestinyLifeSaving(file);
                d.RegisterD(new Constant(1), new D.Drawing(D.DrawingType.PerPeriod), "a");
                d.RegisterD(new Constant(2), new D.Drawing(D.DrawingType.PerPeriod), "b");
                d.Start(2, 3);
                // Loop 1, period 2, dispenser 1 lies at 2 + ((1·3+2)·2+1)·8 = 90, the offset read
                // below.
                d.Save(1, 2, 1, 42.0);
                d.Stop();
                byte[] b = File.ReadAllBytes(file);
                Assert.Equal(2 + 2 * 3 * 2 * 8, b.Length);
                Assert.Equal(0x1A, b[1]);
                Assert.Equal(42.0, BitConverter.ToDouble(b, 2 + ((1 * 3 + 2) * 2 + 1) * 8));
                // Slots never saved read back as NaN; the first one follows the header.
                Assert.True(double.IsNaN(BitConverter.ToDouble(b, 2)));
            }
            finally { File.Delete(file); }
        }

        [Fact]
        public void SparseMatrixXmlRoundTrip()
        {
            // Entries are symmetric and the keys ignore case, so ("b","a") is read as ("a","b")
            // and ("A","c") as ("c","a").
            var m = new SparseMatrix();
            m["b", "a"] = 0.5;
            m["A", "c"] = -0.2;
            m["x", "y"] = 0.7;
            // Setting the mirror entry to 0 removes the pair, so only two correlations are
            // serialized.
            m["y", "x"] = 0;
            var ser = new XmlSerializer(typeof(SparseMatrix));
            var sw = new StringWriter();
            ser.Serialize(sw, m);
            var m2 = (SparseMatrix)ser.Deserialize(new StringReader(sw.ToString()));
            Assert.Equal(0.5, m2["a", "b"]);
            Assert.Equal(-0.2, m2["c", "a"]);
            Assert.False(m2.HasElement("x", "y"));
            Assert.Equal(2, m2.korrelationen.Length);
        }
    }
}
