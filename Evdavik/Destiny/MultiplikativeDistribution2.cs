using System;

namespace Evdavik.Destiny
{
    /// <summary>
    /// Multiplies one draw from each of two distributions: Draw calls the first and then the
    /// second, DrawLocked does the same through their locked draws, and Draw(niveau) always throws
    /// NotSupportedException. The Generator getter returns null and its setter throws.
    /// </summary>
    public class MultiplikativeDistribution2 :IDistribution
    {
        protected readonly IDistribution m_dist1;
        protected readonly IDistribution m_dist2;

        public MultiplikativeDistribution2(IDistribution d1,IDistribution d2)
        {
            m_dist1 = d1;
            m_dist2 = d2;
        }
        public double Draw()
        {
            return m_dist1.Draw()*m_dist2.Draw();
        }
        public double Draw(double niveau)
        {
            throw new NotSupportedException("MultiplikativeDistribution cannot produce random number without Generator");
        }
        public double DrawLocked()
        {
            return m_dist1.DrawLocked()*m_dist2.DrawLocked();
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
