/*
 * Two System.Random subclasses that turn NextDouble into normal draws through norm.qnorm.
 * NormalZufall returns each value directly and also offers static quantile helpers, while
 * NormalZufallSaving stores the last drawn value and its standard quantile in fields so Current
 * can return the previous draw again.
 */
using System;

namespace Evdavik.Destiny
{
	/// <summary>
	/// Normally distributed random numbers.
	/// This Generator have no state-saving!
	/// </summary> 
	public class NormalZufall : Random
	{
		public NormalZufall(int seed) : base(seed) {}

		public double N01()
		{
			return norm.qnorm(this.NextDouble());
		}

        /// <summary>
        /// Negative results are clamped to 0, so mu 0.5 and sigma 1 with a standard quantile of -1
        /// give -0.5 and return 0.
        /// </summary>
        public double NPositiv(double mu, double sigma)
        {
            double ret=mu + sigma * norm.qnorm(this.NextDouble());
            return (ret<0?0:ret);
        }

        /// <summary>
        /// The inverted normal distribution function
        /// NormInv(x;mu;sigma)
        /// </summary>        
        public static double NormInv(double x, double mu, double sigma)
        {
            return mu + sigma * norm.qnorm(x);
        }

        /// <summary>
        /// Quantile of a lognormal whose logarithm has mean mu and standard deviation sigma.
        /// </summary>
        public static double LogNormInv(double x, double mu, double sigma)
        {
            return Math.Exp(mu + sigma * norm.qnorm(x));
        }

        public double NMy0(double sigma)
        {
            return sigma * norm.qnorm(this.NextDouble());
        }

        public double NPositivMy1(double sigma)
        {
            double ret=1 + sigma * norm.qnorm(this.NextDouble());
            return (ret<0?0:ret);
        }
	}

	public class NormalZufallSaving : Random
	{
		public NormalZufallSaving(int seed) : base(seed) {}

        /// <summary>
        /// Both fields start at 0, so Current returns 0 before any draw; each draw method
        /// overwrites both, and the Positiv variants store the clamped value in m_last while
        /// m_lastqnorm keeps the unclamped quantile.
        /// </summary>
        protected double m_last;
        protected double m_lastqnorm;

        public double N(double mu, double sigma)
        {
            m_lastqnorm = norm.qnorm(this.NextDouble());
            return m_last = mu + sigma * m_lastqnorm;
        }

        public double NPositiv(double mu, double sigma)
        {
            m_lastqnorm = norm.qnorm(this.NextDouble());
            m_last = mu + sigma * m_lastqnorm;
            if (m_last < 0) m_last=0;
            return m_last;
        }

        public double Current()
        {
            return m_last;
        }

        public double NMy0(double sigma)
        {
            m_lastqnorm=norm.qnorm(this.NextDouble());
            return m_last = sigma * m_lastqnorm;
        }

        public double NPositivMy1(double sigma)
        {
            m_lastqnorm=norm.qnorm(this.NextDouble());
            m_last = 1 + sigma * m_lastqnorm;
            if (m_last < 0) m_last=0;
            return m_last;
        }
	}
}
