using System;

namespace Evdavik.Destiny
{
    /// <summary>
    /// Caps another distribution from above: each draw method forwards to the wrapped distribution
    /// and returns the smaller of its result and m_maximum, so with maximum 10 a draw of 12.5
    /// becomes 10 and 7 stays 7. NaN fails the comparison and passes through. The Generator getter
    /// gives null and the setter throws.
    /// </summary>
    public class MaximumDistribution : IDistribution
    {
        private IDistribution m_internal;
        private double m_maximum;

        public MaximumDistribution(IDistribution distribution, double maximum)
        {
            m_internal = distribution;
            m_maximum = maximum;
        }

        public double Draw()
        {
            double val = m_internal.Draw();
            return (val > m_maximum ? m_maximum : val);
        }
        public double Draw(double niveau)
        {
            double val=m_internal.Draw(niveau);
            return (val>m_maximum?m_maximum:val);
        }
        public double DrawLocked()
        {
            double val=m_internal.DrawLocked();
            return (val>m_maximum?m_maximum:val);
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
