using System;

namespace Evdavik.Destiny
{
	/// <summary>
	/// Allokation einer Normalverteilung mit Erwartungswert mu und Standardabweichung sigma.
	/// </summary>
	public class NormalAllocation : GenericAllocator
	{
		protected readonly double m_mu;
		protected readonly double m_sigma;

		public NormalAllocation(NormalDistribution distribution, double mu, double sigma)
			: base(distribution)
		{
			m_mu = mu;
			m_sigma = sigma;
		}

		public override string ToString()
		{
			return string.Format("N({0};{1})", m_mu, m_sigma);
		}
	}
}
