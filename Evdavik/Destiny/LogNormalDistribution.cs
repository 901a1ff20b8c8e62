/*
 * Draws lognormal numbers by inverse transform: a uniform value from the generator, or the
 * caller's level in Draw(niveau), goes through norm.qnorm with the log-scale parameters m_mu and
 * m_sigma and is then exponentiated. The parameterless constructor leaves m_mu at 0 and m_sigma at
 * 1, and the two-argument one derives both from a target mean and standard deviation.
 */
using System;

namespace Evdavik.Destiny
{
	/// <summary>
	///mu													
    ///sigma
    ///
    ///Mean	exp(mu+sigma^2/2)
    ///Median	exp(mu)
    ///Variance	(exp(sigma^2)-1)*exp(2mu+sigma^2)
	/// </summary>
	public class LogNormalDistribution : IDistribution
    {
        protected Generator m_Generator;
        protected double m_mu;
        protected double m_sigma;

        #region Constructor
        public LogNormalDistribution()
        {
            m_Generator = Randomizer.GetDefaultGenerator();
            m_sigma=1;
        }

        public Generator Generator
        {
            get
            {
                return m_Generator;
            }
            set
            {
                this.m_Generator = value;
            }
        }

        public LogNormalDistribution(double mu, double sigma)
        {
            m_Generator = Randomizer.GetDefaultGenerator();
            // This matches the moments in the summary: for mu = 1 and sigma = 1, m_sigma = sqrt(ln
            // 2) ≈ 0.8326 and m_mu ≈ -0.3466, so the mean exp(m_mu + m_sigma²/2) = exp(0) = 1.
            this.m_sigma = Math.Sqrt(Math.Log(sigma * sigma / mu / mu + 1));
            this.m_mu = Math.Log(mu) - m_sigma * m_sigma / 2.0;
        }
        #endregion
        #region IDistribution-Member

        public double DrawLocked()
        {
            double u;
            // Only the generator call is locked; the quantile and the exponential run outside the
            // lock.
            lock (m_Generator)
            {
                u = m_Generator.NextDouble();
            }
            return Math.Exp(norm.qnorm(u, m_mu, m_sigma));
        }
        public double Draw()
        {
            return Math.Exp(norm.qnorm(m_Generator.NextDouble(),m_mu,m_sigma));
        }
        public double Draw(double niveau)
        {
            return Math.Exp(norm.qnorm(niveau,m_mu,m_sigma));
        }
        #endregion

        public const double SQRT_2PI = 2.506628274631;

        public static double LogNormalDichte(double x, double mu, double sigma)
        {
            if (sigma == 0) return 0;
            return Math.Exp(-Math.Pow((Math.Log(x) - mu), 2) / 2 / sigma / sigma) / x / sigma / SQRT_2PI;
        }

        public double Dichte(double x)
        {
            return LogNormalDichte(x, m_mu, m_sigma);
        }
    }
}
