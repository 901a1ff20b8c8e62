using System;

namespace Evdavik.Destiny
{
    /// <summary>
    /// Bounds another distribution from below: every draw method forwards to the wrapped
    /// distribution and replaces any result under m_minimum by m_minimum, so with minimum 0 a draw
    /// of -3 gives 0 and 2 stays 2. NaN fails the comparison and passes through unchanged.
    /// </summary>
    public class MinimumDistribution :IDistribution
    {
        private IDistribution m_internal;
        private double m_minimum;

        public MinimumDistribution(IDistribution distribution, double minimum)
        {
            m_internal=distribution;
            m_minimum=minimum;
        }
        public double Draw()
        {
            double val=m_internal.Draw();
            return (val<m_minimum?m_minimum:val);
        }
        public double Draw(double niveau)
        {
            double val=m_internal.Draw(niveau);
            return (val<m_minimum?m_minimum:val);
        }
        public double DrawLocked()
        {
            double val=m_internal.DrawLocked();
            return (val<m_minimum?m_minimum:val);
        }

        public Generator Generator
        {
            get
            {
                return null;
            }
            set
            {
                throw new NotSupportedException();
            }
        }
    }
}
