/*
 * Tests the rules of Project.Simulate2, the result classes ergebnis and verteilung, binomial lines
 * and change tracking on loaded packages, all without the main window. xUnit creates a new
 * instance for each test, so the constructor runs Einrichten before every test. Simuliere builds a
 * package with only the tax rate set and a balance sheet with fixed total and CE. The numbers in
 * the tests are small fixed amounts, so the expected means can be traced by hand.
 */
using System;
using System.IO;
using System.Linq;
using Evdavik.BasicApp;
using Evdavik.Destiny;
using Evdavik.Distribution;
using Risikoaggregation.Data;
using Risikoaggregation.Properties;
using Xunit;

namespace Risikoaggregation.Tests
{
    /// <summary>
    /// The rules Simulate2 and its results rest on.
    /// </summary>
    public class RuleTests
    {
        public RuleTests()
        {
            Fenster.Einrichten();
        }

        private static Zahlungsinventar Inventar(params Zahlung[] zahlungen)
        {
            var inv = new Zahlungsinventar();
            inv.AddRange(zahlungen);
            return inv;
        }

        /// <summary>
        /// Total 1000 and CE 700 are fixed. Only the equity, the tax rate and the rating limit
        /// (default 1) change between calls.
        /// </summary>
        private static simulergebnisse Simuliere(Zahlungsinventar ein, Zahlungsinventar aus, double steuer, double ek, double grenze = 1)
        {
            var pp = new ProjectPackage { steuersatz = steuer };
            return Project.Simulate2(ein, aus, new Bilanz { Eigenkapital = ek, Bilanzsumme = 1000, CE = 700, RatingGrenze = grenze }, pp);
        }

        [Fact]
        public void ProfitsAreTaxedLossesNotAndLossesBeyondTheEquityThreatenTheCompany()
        {
            // Z is not operating, so EBIT is 500 - 300 = 200, while profit before tax is 300. Tax
            // at 0.5 leaves 150, and the equity ratio is (400 + 150) / 1000 = 0.55.
            simulergebnisse gewinn = Simuliere(Inventar(Fenster.Fest("U", 500), Fenster.Fest("Z", 100, false)), Inventar(Fenster.Fest("K", 300)), 0.5, 400);
            Assert.Equal(300, gewinn.GewinnVorSteuern.mw, 6);
            Assert.Equal(150, gewinn.GewinnNachSteuern.mw, 6);
            Assert.Equal(200, gewinn.EBIT.mw, 6);
            Assert.Equal(0.55, gewinn.EKQ.mw, 6);
            Assert.Equal(0, gewinn.verlustwahrscheinlickeit);
            Assert.Equal(0, gewinn.Bestandsgefährdung);

            // A loss of 100 - 300 = -200 is not taxed. It is larger than the equity of 150, so
            // equity loss and threat to the company both have probability 1.
            simulergebnisse verlust = Simuliere(Inventar(Fenster.Fest("U", 100)), Inventar(Fenster.Fest("K", 300)), 0.5, 150);
            Assert.Equal(-200, verlust.GewinnNachSteuern.mw, 6);
            Assert.Equal(1, verlust.verlustwahrscheinlickeit);
            Assert.Equal(1, verlust.EKVerlustWkt);
            Assert.Equal(1, verlust.Bestandsgefährdung);

            // The loss of 50 stays within the equity of 150, so equity is never lost. Even so,
            // with the rating limit set to 0 instead of 1, the company counts as threatened.
            simulergebnisse rating = Simuliere(Inventar(Fenster.Fest("U", 100)), Inventar(Fenster.Fest("K", 150)), 0.5, 150, 0);
            Assert.Equal(0, rating.EKVerlustWkt);
            Assert.Equal(1, rating.Bestandsgefährdung);
        }

        [Fact]
        public void VariableCostsFollowTheRevenuesDeviationFromPlan()
        {
            // Revenue is uniform on 50..150, with a standard deviation of about 100 / sqrt(12) ≈
            // 28.9.
            var umsatz = new Zahlung(ZahlungsTyp.Umsatz, "U") { Verteilung = "uniform" };
            var gleich = (IllustrateUniform)umsatz.Distribution.PickedIllustration;
            gleich.Min = 50;
            gleich.Max = 150;
            var kosten = Fenster.Fest("K", 100);
            // Fully variable costs follow the revenue's deviation from plan, so profit before tax
            // has no spread. With Variabel set to 0, the spread of profit is that of revenue.
            kosten.Variabel = 1;

            simulergebnisse sim = Simuliere(Inventar(umsatz), Inventar(kosten), 0, 100);
            Assert.Equal(0, sim.GewinnVorSteuern.mwabw, 6);
            Assert.True(sim.Einnahmen.mwabw > 20);

            kosten.Variabel = 0;
            Assert.True(Simuliere(Inventar(umsatz), Inventar(kosten), 0, 100).GewinnVorSteuern.mwabw > 20);
        }

        [Fact]
        public void ErgebnisInterpolatesItsQuantilesAndLeavesTheVectorAlone()
        {
            // Sorted, the values are 1..5. The mean is 3 and the population variance is
            // (4+1+0+1+4) / 5 = 2. The 5 % quantile lies at position 0.05 × 4 = 0.2, which gives
            // 1.2, and the 95 % quantile at 3.8, which gives 4.8. VaR is the mean minus the
            // quantile, 3 - 1.2 = 1.8. No entry exists for level 0.5.
            double[] werte = { 4, 1, 3, 2, 5 };
            var e = new ergebnis(werte);
            Assert.Equal(new double[] { 4, 1, 3, 2, 5 }, werte);
            Assert.Equal(3, e.mw);
            Assert.Equal(Math.Sqrt(2), e.mwabw, 10);
            Assert.Equal(1.2f, e[0.05f].quantil, 5);
            Assert.Equal(4.8f, e[1f - 0.05f].quantil, 5);
            Assert.Equal(3 - 1.2f, e[0.05f].VaR, 5);
            Assert.Null(e[0.5f]);
            Assert.Equal(1.8, new simulergebnisse { GewinnNachSteuern = e }.RAC(0.05, true), 5);
        }

        [Fact]
        public void VerteilungCountsRelativeFrequenciesInEqualClustersAndOnePointForEqualValues()
        {
            // The 1000 values 999..0 span 999, and a cluster width of 9.99 gives 100 equal
            // clusters with relative frequency 0.01 each. Three equal values collapse into one
            // discrete cluster with frequency 1.
            var v = new verteilung("v", Enumerable.Range(0, 1000).Select(i => (double)(999 - i)).ToArray(), false);
            Assert.Equal(verteilung.cluster_number, v.cluster.Length);
            Assert.All(v.cluster, c => Assert.Equal(0.01f, c.frequence, 5));
            Assert.Equal(9.99f, v.DefaultClusterWidth, 4);
            Assert.True(v.IsEquidistant);

            var fest = new verteilung("f", new double[] { 7, 7, 7 }, false);
            Assert.True(fest.cluster.Single().IsDiscrete);
            Assert.Equal(1, fest.cluster[0].frequence);
        }

        [Fact]
        public void ABinomialLineOccursWithItsProbabilityAndCountsInThePlanFromTheLimitOn()
        {
            var z = new Zahlung(ZahlungsTyp.Sonstiges, "B") { Verteilung = "fixbinomial" };
            var ill = (IllustrateFixBinomial)z.Distribution.PickedIllustration;
            ill.hoehe = 10;
            ill.EintrittsWkt = 0.3;
            IDistribution d = z.Distribution.CreateDistribution();
            double[] zuege = Enumerable.Range(0, 20000).Select(i => d.Draw()).ToArray();
            Assert.All(zuege, x => Assert.True(x == 0 || x == 10));
            // Out of 20000 draws, the share that equals 10 must round to 0.3 at one decimal.
            Assert.Equal(0.3, zuege.Count(x => x == 10) / 20000.0, 1);

            // Below the planning limit, the line adds nothing to the plan value. At the limit, its
            // full amount of 10 counts.
            Assert.Equal(0, Inventar(z).Planwert);
            ill.EintrittsWkt = Settings.Default.PlanungGrenze;
            Assert.Equal(10, Inventar(z).Planwert);
        }

        [Fact]
        public void AnEditedCabinetInALoadedPackageMarksTheDocumentUnsaved()
        {
            var streamer = new ProjectPackageStreamer();
            var pp = (ProjectPackage)streamer.DoFileNew();
            pp.Projekt(0).Einnahmen.Add(Fenster.Fest("U", 5));
            // A round trip through a MemoryStream gives a package produced by DoFileRead. Clearing
            // the flag afterwards shows that the later change to FixedValue alone marks the
            // document unsaved.
            var mem = new MemoryStream();
            streamer.DoFileWrite(pp, mem, "x.xml");
            mem.Position = 0;
            var geladen = (ProjectPackage)streamer.DoFileRead(mem, null);
            CurrentDocument.Instance.IsUnsaved = false;

            geladen.Projekt(0).Einnahmen.Zahlungen[0].Distribution.FixedValue = 6;
            Assert.True(CurrentDocument.Instance.IsUnsaved);
        }
    }
}
