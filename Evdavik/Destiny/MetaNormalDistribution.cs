using System;

namespace Evdavik.Destiny
{
	/// <summary>
	/// Normalverteilung mit unsicheren Parametern: je Ziehung werden mu und sigma gezogen, dann
	/// der Wert.
	/// </summary>
	public class MetaNormalDistribution : IDistribution
	{
		protected Generator m_Generator;
		protected readonly IDistribution m_mu;
		protected readonly IDistribution m_sigma;

		public MetaNormalDistribution(IDistribution mu, IDistribution sigma)
		{
			m_Generator = Randomizer.GetDefaultGenerator();
			m_mu = mu;
			m_sigma = sigma;
		}

		public Generator Generator
		{
			get { return m_Generator; }
			set { m_Generator = value; }
		}

		public double Draw()
		{
			return norm.qnorm(m_Generator.NextDouble(), m_mu.Draw(), m_sigma.Draw());
		}
		public double Draw(double niveau)
		{
			// Gezogene Parameter haben kein festes Quantil.
			throw new NotSupportedException("MetaNormalDistribution cannot produce a quantile");
		}
		public double DrawLocked()
		{
			double mu = m_mu.DrawLocked();
			double sigma = m_sigma.DrawLocked();
			double u;
			lock (m_Generator)
			{
				u = m_Generator.NextDouble();
			}
			return norm.qnorm(u, mu, sigma);
		}
	}
}
