/*
 * Defines three distribution factories and a sampler with uncertain parameters. Each factory works
 * under its key: "fix" for a fixed value, "uniform" for a uniform interval and "dreieck" for a
 * triangle. For that key it makes the illustration, the input control, the simulation distribution
 * and a preview series. MetaLogNormalDistribution draws both log-normal parameters anew from two
 * other distributions on every sample.
 */
using System;
using System.Windows.Forms.DataVisualization.Charting;
using Evdavik.Destiny;

namespace Evdavik.Distribution
{
    /// <summary>
    /// Fester Wert: 0 gibt die gemeinsame Constant.Zero.
    /// </summary>
    [DistributionAttribute("fix")]
    public class Fix : DistributionFactory
    {
        public Fix()
            : base("fix")
        { }
        public override Illustration CreateIllustration()
        {
            return new IllustrateFix() { Name = this.Name };
        }
        public override IDistributionControl CreateControl()
        {
            return new EditorFix();
        }
        public override IDistribution CreateDistribution(Illustration fd)
        {
            IllustrateFix fix = (IllustrateFix)fd;
            // A height of 0 returns the shared Constant.Zero instead of a new object.
            if (fix.hoehe == 0.0) return Constant.Zero;
            return new Constant(fix.hoehe);
        }
        public override Series SchemeChart(Illustration parameter)
        {
            IllustrateFix fix = parameter as IllustrateFix;
            var s = new Series();
            s.ChartType = SeriesChartType.Column;
            // The preview is a single column of height 1 at the fixed value.
            s.Points.AddXY(fix.hoehe, 1.0);
            return s;
        }
    }

    /// <summary>
    /// Die Gleichverteilung, neu angelegt als Intervall von Min bis Max.
    /// </summary>
    [DistributionAttribute("uniform")]
    public class GleichverteilungInterval : Gleichverteilung
    {
        public override Illustration CreateIllustration()
        {
            // Differs from its base only here: new illustrations start in interval mode.
            return new IllustrateUniform() { Name = this.Name, interval = true };
        }
    }

    /// <summary>
    /// Dreiecksverteilung von Min über den häufigsten Wert Mod bis Max.
    /// </summary>
    [DistributionAttribute("dreieck")]
    public class Dreiecksverteilung : DistributionFactory
    {
        public Dreiecksverteilung()
            : base("dreieck")
        { }
        public override Illustration CreateIllustration()
        {
            return new IllustrateDreieck() { Name = this.Name };
        }
        public override IDistributionControl CreateControl()
        {
            return new EditorDreieck();
        }
        public override IDistribution CreateDistribution(Illustration fd)
        {
            IllustrateDreieck d = (IllustrateDreieck)fd;
            // Only all three values at 0 count as empty. NaN values still reach
            // TriangularDistribution.
            if (d.IsEmpty()) return Constant.Zero;
            return new TriangularDistribution(d.Min, d.Mod, d.Max);
        }
        public override Series SchemeChart(Illustration parameter)
        {
            IllustrateDreieck d = parameter as IllustrateDreieck;
            var s = new Series();
            s.ChartType = SeriesChartType.Area;
            // The preview shows only the shape, with its peak at height 1. For example, Min 10,
            // Mod 20 and Max 60 give the points (10,0), (20,1) and (60,0).
            s.Points.AddXY(d.Min, 0.0);
            s.Points.AddXY(d.Mod, 1.0);
            s.Points.AddXY(d.Max, 0.0);
            return s;
        }
    }

    /// <summary>
    /// Lognormalverteilung mit unsicheren Parametern: je Ziehung werden Erwartungswert und
    /// Streuung gezogen, dann der Wert.
    /// </summary>
    public class MetaLogNormalDistribution : IDistribution
    {
        protected Generator m_Generator;
        protected readonly IDistribution m_ew;
        protected readonly IDistribution m_dev;

        public MetaLogNormalDistribution(IDistribution ew, IDistribution dev)
        {
            // Can be replaced later through the Generator property.
            m_Generator = Randomizer.GetDefaultGenerator();
            m_ew = ew;
            m_dev = dev;
        }

        public Generator Generator
        {
            get { return m_Generator; }
            set { m_Generator = value; }
        }

        public double Draw()
        {
            // Each call draws an expected value and a deviation. It then maps one uniform number
            // through Draw(double) of a fresh LogNormalDistribution built from them.
            return new LogNormalDistribution(m_ew.Draw(), m_dev.Draw()).Draw(m_Generator.NextDouble());
        }
        public double Draw(double niveau)
        {
            // With random parameters there is no fixed distribution, so no quantile can be given
            // for a level.
            throw new NotSupportedException("MetaLogNormalDistribution cannot produce a quantile");
        }
        public double DrawLocked()
        {
            // The parameters come from the inner distributions' own locked draws. Only the shared
            // generator is locked here, and the distribution is built outside the lock.
            double ew = m_ew.DrawLocked();
            double dev = m_dev.DrawLocked();
            double u;
            lock (m_Generator)
            {
                u = m_Generator.NextDouble();
            }
            return new LogNormalDistribution(ew, dev).Draw(u);
        }
    }
}
