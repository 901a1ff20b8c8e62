/*
 * Rounds each draw of another distribution to m_decimals places with Math.Round, which rounds
 * midpoints to even by default, so 2.5 at 0 decimals gives 2; decimals outside 0 to 15 make
 * Math.Round throw.
 */
using System;

namespace Evdavik.Destiny
{
	public class RoundDistribution : IDistribution
	{
		private IDistribution m_internal;
		private int m_decimals;
		public RoundDistribution(IDistribution distribution, int decimals)
		{
			m_internal=distribution;
			m_decimals=decimals;
		}
		public double Draw()
		{
			return Math.Round(m_internal.Draw(),m_decimals);
		}
		public double Draw(double niveau)
		{
			return Math.Round(m_internal.Draw(niveau),m_decimals);
		}
		public double DrawLocked()
		{
			return Math.Round(m_internal.DrawLocked(),m_decimals);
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
