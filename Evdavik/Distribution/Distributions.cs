/*
 * Factories, one per distribution name given in DistributionAttribute. Each factory creates that
 * distribution's parameter object, its editor control, an IDistribution built from the parameters
 * and a chart Series for previews. Degenerate parameters give Constant.Zero, or a Constant for a
 * fixed nonzero ew, in place of a real distribution. The Meta variants turn each parameter into a
 * distribution of its own and offer no preview, returning null from SchemeChart. Only the normal
 * factory overrides CreateAllocator.
 */
using System.Data;
using System.Windows.Forms;
using System.Xml.Serialization;
using System.Data.Common;
using System.IO;
using Evdavik.DynXML;
using Evdavik.Destiny;
using teldarel.common;
using System.Windows.Forms.DataVisualization.Charting;
using DataSet = System.Data.DataSet;
using DataTable = System.Data.DataTable;
using Evdavik;


namespace Evdavik.Distribution
{
    [DistributionAttribute("uniform")]
    public class Gleichverteilung : DistributionFactory
    {
        public Gleichverteilung()
            : base("uniform")
        { }
        public override Illustration CreateIllustration()
        {
            return new IllustrateUniform() { Name = this.Name };
        }
        public override IDistributionControl CreateControl()
        {
            return new EditorUniform();
        }

        public override IDistribution CreateDistribution(Illustration fd)
        {
            // The direct cast throws if the parameters belong to a different factory. The same
            // holds for the other CreateDistribution methods.
            IllustrateUniform gleich = (IllustrateUniform)fd;
            if (gleich.IsEmpty()) return Constant.Zero;
            // The interval receives its start and its width. For example, CMin 2 and CMax 5 give
            // (2, 3).
            return new SchadensverteilungIntervall(gleich.CMin(),
                gleich.CMax() - gleich.CMin());
        }

        public override Series SchemeChart(Illustration parameter)
        {
            IllustrateUniform gleich = parameter as IllustrateUniform;
            var s = new Series();
            s.ChartType = SeriesChartType.Area;
            // A zero width is drawn as a vertical line of height 1 at CMitte.
            if (gleich.CWidth() == 0)
            {
                s.Points.AddXY(gleich.CMitte(), 0.0);
                s.Points.AddXY(gleich.CMitte(), 1.0);
            }
            else
            {
                // Otherwise the four points trace a rectangle of height 1 from CMin to CMax. Only
                // the shape matters here, so the height is not normalized.
                s.Points.AddXY(gleich.CMin(), 0.0);
                s.Points.AddXY(gleich.CMin(), 1.0);
                s.Points.AddXY(gleich.CMax(), 1.0);
                s.Points.AddXY(gleich.CMax(), 0.0);
            }
            return s;
        }
    }

    [DistributionAttribute("normal")]
    public class Normalverteilung : DistributionFactory
    {
        public Normalverteilung()
            : base("normal")
        { }
        public override Illustration CreateIllustration()
        {
            return new IllustrateNormal() { Name = this.Name };
        }
        public override IDistributionControl CreateControl()
        {
            // The normal factory reuses the log-normal editor.
            return new EditorLogNormal();
        }

        public override IAllocator CreateAllocator(Illustration fd)
        {
            IllustrateNormal normal = (IllustrateNormal)fd;
            // A fixed normal becomes Constant.Zero when ew is 0.0 and a Constant of ew otherwise.
            // Only the non-fixed case gets a NormalAllocation.
            if (normal.IsFix()) 
                if(normal.ew==0.0)
                    return Constant.Zero;
                else
                    return new Constant(normal.ew);
            else
                return new NormalAllocation(NormalDistribution.Create(normal.ew, normal.GetDevAbsolute()) as NormalDistribution,
                    normal.ew,normal.GetDevAbsolute());
        }
        public override IDistribution CreateDistribution(Illustration fd)
        {
            IllustrateNormal normal = (IllustrateNormal)fd;
            if (normal.IsFix())
                if (normal.ew == 0.0)
                    return Constant.Zero;
                else
                    return new Constant(normal.ew);
            else
                return NormalDistribution.Create(normal.ew, normal.GetDevAbsolute());
        }

        public override Series SchemeChart(Illustration parameter)
        {
            IllustrateNormal normal = parameter as IllustrateNormal;
            var s = new Series();
            // Zero deviation cannot give a density curve, so that case is drawn as one column at
            // ew.
            if (normal.GetDevAbsolute() != 0)
            {
                s.ChartType = SeriesChartType.SplineArea;
                IDistribution n
                    = NormalDistribution.Create(normal.ew, normal.GetDevAbsolute());
                double x;
                double p;
                // Probabilities step by 0.01. Because 0.01 is not exact in binary, p accumulates
                // drift, so the upper bound is tested with >= rather than ==.
                for (p = 0.0; p <= 1.0; p += 0.01)
                {
                    // The probability passed to Draw is clamped to 0.00001 at the bottom and
                    // 0.99999 at the top.
                    x = n.Draw((p == 0.0? 0.00001 : (p >= 1.0? 0.99999 : p)));
                    double y = norm.dnorm(x, normal.ew, normal.GetDevAbsolute());
                    // Points whose density is NaN are dropped, so the series may have fewer than
                    // 101 points.
                    if(!double.IsNaN(y))
                        s.Points.AddXY(x, y);
                }
            }
            else
            {
                s.ChartType = SeriesChartType.Column;
                s.Points.AddXY(normal.ew, 1.0);
            }
            return s;
        }
    }

    [DistributionAttribute("MetaNormal")]
    public class MetaNormalverteilung : DistributionFactory
    {
        public MetaNormalverteilung()
            : base("MetaNormal")
        { }
        public override Illustration CreateIllustration()
        {
            return new VerteilungMetaNormal() { Name = this.Name };
        }
        public override IDistributionControl CreateControl()
        {
            // The meta normal factory shares its editor with the meta log-normal.
            return new EditorMetaLogNormal();
        }

        public override IDistribution CreateDistribution(Illustration fd)
        {
            VerteilungMetaNormal normal = (VerteilungMetaNormal)fd;
            if (normal.IsEmpty()) return Constant.Zero;
            // Unlike the plain normal, ew and DevAbsolute each produce a distribution of their own
            // before being combined.
            return new MetaNormalDistribution(normal.ew.CreateDistribution(), normal.DevAbsolute.CreateDistribution());
        }

        public override Series SchemeChart(Illustration parameter)
        {
            return null;
        }
    }

    [DistributionAttribute("lognormal")]
    public class LogNormalverteilung : DistributionFactory
    {

        public LogNormalverteilung()
            : base("lognormal")
        { }
        public override Illustration CreateIllustration()
        {
            return new IllustrateLogNormal() { Name = this.Name };
        }
        public override IDistributionControl CreateControl()
        {
            return new EditorLogNormal();
        }

        public override IDistribution CreateDistribution(Illustration fd)
        {
            IllustrateLogNormal normal = (IllustrateLogNormal)fd;
            // This uses the same fixed-value rule as the normal factory, but the non-fixed case
            // builds a LogNormalDistribution directly.
            if (normal.IsFix())
                if (normal.ew == 0.0)
                    return Constant.Zero;
                else
                    return new Constant(normal.ew);
            else
                return new LogNormalDistribution(normal.ew, normal.GetDevAbsolute());
        }
        public override Series SchemeChart(Illustration parameter)
        {
            IllustrateLogNormal normal = parameter as IllustrateLogNormal;
            var s = new Series();
            if (normal.GetDevAbsolute() != 0)
            {
                s.ChartType = SeriesChartType.SplineArea;
                LogNormalDistribution n
                    = new LogNormalDistribution(normal.ew, normal.GetDevAbsolute());
                double x;
                double p;
                for (p= 0.0; p <= 1.0; p += 0.01)
                {
                    x = n.Draw((p == 0.0 ? 0.00001 : (p >= 1.0 ? 0.99999 : p)));
                    // The density comes from the distribution's own Dichte here, while the normal
                    // chart calls norm.dnorm instead.
                    double y = n.Dichte(x);
                    if (!double.IsNaN(y))
                        s.Points.AddXY(x, y);
                }
            }
            else
            {
                s.ChartType = SeriesChartType.Column;
                s.Points.AddXY(normal.ew, 1.0);
            }
            return s;
        }
    }

    [DistributionAttribute("MetaLogNormal")]
    public class MetaLogNormalverteilung : DistributionFactory
    {
        public MetaLogNormalverteilung()
            : base("MetaLogNormal")
        { }
        public override Illustration CreateIllustration()
        {
            return new VerteilungMetaLogNormal() { Name = this.Name };
        }
        public override IDistributionControl CreateControl()
        {
            return new EditorMetaLogNormal();
        }

        /// <summary>
        /// Empty parameters give Constant.Zero; otherwise ew and DevAbsolute are each turned into
        /// a distribution, as in the meta normal.
        /// </summary>
        public override IDistribution CreateDistribution(Illustration fd)
        {
            VerteilungMetaLogNormal normal = (VerteilungMetaLogNormal)fd;
            if (normal.IsEmpty()) return Constant.Zero;
            return new MetaLogNormalDistribution(normal.ew.CreateDistribution(), normal.DevAbsolute.CreateDistribution());
        }

        public override Series SchemeChart(Illustration parameter)
        {
            return null;
        }
    }

    [DistributionAttribute("normalpareto")]
    public class NormalParetoVerteilung : DistributionFactory
    {
        public NormalParetoVerteilung()
            : base("normalpareto")
        { }
        public override Illustration CreateIllustration()
        {
            return new IllustrateNormalPareto() { Name = this.Name };
        }
        public override IDistributionControl CreateControl()
        {
            return new EditorParetoNormal();
        }

        public override IDistribution CreateDistribution(Illustration fd)
        {
            IllustrateNormalPareto ill = (IllustrateNormalPareto)fd;
            if (ill.IsEmpty()) return Constant.Zero;
            // The four parameters are passed as plain values in the order ew, DevAbsolute, potenz,
            // grenze.
            return new SchadensverteilungParetoNormal(ill.ew,
                    ill.DevAbsolute, ill.potenz, ill.grenze);
        }

        public override Series SchemeChart(Illustration parameter)
        {
            return null;
        }
    }

    [DistributionAttribute("MetaParetoNormal")]
    public class MetaNormalParetoNormalVerteilung : DistributionFactory
    {
        public MetaNormalParetoNormalVerteilung()
            : base("MetaParetoNormal")
        { }
        public override Illustration CreateIllustration()
        {
            return new VerteilungMetaParetoNormal() { Name = this.Name };
        }
        public override IDistributionControl CreateControl()
        {
            return new EditorMetaParetoNormal();
        }

        public override IDistribution CreateDistribution(Illustration fd)
        {
            VerteilungMetaParetoNormal ill = (VerteilungMetaParetoNormal)fd;
            if (ill.IsEmpty()) return Constant.Zero;
            // Each of the same four parameters is turned into a distribution, in the same order as
            // the non-meta version.
            return new MetaParetoNormalDistribution(ill.ew.CreateDistribution(),
                ill.DevAbsolute.CreateDistribution(),
                ill.potenz.CreateDistribution(),
                ill.grenze.CreateDistribution());
        }

        public override Series SchemeChart(Illustration parameter)
        {
            return null;
        }
    }
}
