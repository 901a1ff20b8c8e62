/*
 * Shifts another distribution: each draw method forwards to the wrapped distribution and adds
 * m_addend, so addend 5 turns a draw of -2 into 3. The Generator getter returns null and its
 * setter throws.
 */
using System;

namespace Evdavik.Destiny
{
	public class TranslateDistribution : IDistribution
	{
		private IDistribution m_internal;
		private double m_addend;
		public TranslateDistribution(IDistribution distribution, double addend)
		{
			m_internal=distribution;
			m_addend=addend;
		}
		public double Draw()
		{
			return m_internal.Draw()+m_addend;
		}
		public double Draw(double niveau)
		{
			return m_internal.Draw(niveau)+m_addend;
		}
		public double DrawLocked()
		{
			return m_internal.DrawLocked()+m_addend;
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
