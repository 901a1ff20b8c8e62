using System;

namespace Evdavik.Destiny
{
	/// <summary>
	/// Multiplies one draw from each of several distributions onto a start value, which is 1 unless
	/// given. Draw and DrawLocked walk the array in order, one draw per element, and Draw(niveau)
	/// always throws NotSupportedException.
	/// </summary>
	public class MultiplikativeDistribution :IDistribution
	{
		protected readonly IDistribution[] m_distributions;
        protected double m_StartValue;
		
		/// <summary>
		/// This overload stores the array as given with start value 1; an empty array makes every
		/// draw return 1.
		/// </summary>
		public MultiplikativeDistribution(IDistribution[] distributions)
		{
			m_distributions=distributions;
            m_StartValue = 1;
		}
		public MultiplikativeDistribution(IDistribution[] distributions,double StartValue)
		{
			if (distributions == null) throw new ArgumentException("MultipicativeDistribution.distributions");

			foreach (IDistribution d in distributions) if (d == null) throw new ArgumentException("distribution==null");
			
			m_distributions = distributions;
            m_StartValue = StartValue;
		}
		public double Draw()
		{
            double ret = m_StartValue;
			// Example: start value 2 and factor draws 1.5 and 3 give 2 × 1.5 × 3 = 9.
			for(int i=0;i<m_distributions.Length;i++) ret*=m_distributions[i].Draw();
			return ret;
		}
		public double Draw(double niveau)
		{
			throw new NotSupportedException("MultiplikativeDistribution cannot produce random number without Generator");
		}
		public double DrawLocked()
		{
			double ret=m_StartValue;
			for(int i=0;i<m_distributions.Length;i++) ret*=m_distributions[i].DrawLocked();
			return ret;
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
