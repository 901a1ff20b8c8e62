/*
 * Scales another distribution: each Draw, Draw(niveau) and DrawLocked forwards to the wrapped
 * distribution and multiplies its result by m_factor, so level support and locking come from the
 * wrapped object.
 */
using System;

namespace Evdavik.Destiny
{
	public class FactorizeDistribution : IDistribution
	{
		private IDistribution m_internal;
		private double m_factor;
		public FactorizeDistribution(IDistribution distribution, double factor)
		{
			m_internal=distribution;
			m_factor=factor;
		}
		public double Draw()
		{
			return m_internal.Draw()*m_factor;
		}
		public double Draw(double niveau)
		{
			return m_internal.Draw(niveau)*m_factor;
		}
		public double DrawLocked()
		{
			return m_internal.DrawLocked()*m_factor;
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
