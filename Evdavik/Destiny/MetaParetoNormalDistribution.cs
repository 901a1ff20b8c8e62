/*
 * A distribution whose four Pareto-normal parameters are themselves distributions, combined with
 * one uniform number in SchadensverteilungParetoNormal.Quantil. Draw takes everything without
 * locking. DrawLocked draws each parameter through its own DrawLocked, and only then locks this
 * instance's generator.
 */
using System;

namespace Evdavik.Destiny
{
	/// <summary>
	/// SchadensverteilungParetoNormal mit unsicheren Parametern: je Ziehung werden alle vier
	/// gezogen, dann der Wert.
	/// </summary>
	public class MetaParetoNormalDistribution : IDistribution
	{
		protected Generator m_Generator;
		protected readonly IDistribution m_ew;
		protected readonly IDistribution m_dev;
		protected readonly IDistribution m_potenz;
		protected readonly IDistribution m_grenze;

		public MetaParetoNormalDistribution(IDistribution ew, IDistribution dev, IDistribution potenz, IDistribution grenze)
		{
			// This is the shared default instance, so its lock is the same object that other
			// distributions using it lock in their DrawLocked.
			m_Generator = Randomizer.GetDefaultGenerator();
			m_ew = ew;
			m_dev = dev;
			m_potenz = potenz;
			m_grenze = grenze;
		}

		public Generator Generator
		{
			get { return m_Generator; }
			set { m_Generator = value; }
		}

		public double Draw()
		{
			return SchadensverteilungParetoNormal.Quantil(m_Generator.NextDouble(), m_ew.Draw(), m_dev.Draw(), m_potenz.Draw(), m_grenze.Draw());
		}
		public double Draw(double niveau)
		{
			// Gezogene Parameter haben kein festes Quantil.
			throw new NotSupportedException("MetaParetoNormalDistribution cannot produce a quantile");
		}
		public double DrawLocked()
		{
			// The parameters are drawn before the lock is taken, so their own locks are never
			// nested inside this one.
			double ew = m_ew.DrawLocked(), dev = m_dev.DrawLocked(), potenz = m_potenz.DrawLocked(), grenze = m_grenze.DrawLocked();
			double u;
			lock (m_Generator)
			{
				u = m_Generator.NextDouble();
			}
			return SchadensverteilungParetoNormal.Quantil(u, ew, dev, potenz, grenze);
		}
	}
}
