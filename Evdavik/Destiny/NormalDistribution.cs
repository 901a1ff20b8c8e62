/*
 * Normal draws by inverse transform: the generator's uniform value, or a caller-given level in
 * Draw(niveau), is mapped through norm.qnorm. The base class applies m_mu and m_sigma, while the
 * subclasses override all three draw methods to fix mu at 0, fix both parameters at 0 and 1, or
 * clamp negative results to zero, all reading the same protected generator and parameter fields.
 * Create picks a type from the parameters, since the Mu setter refuses zero.
 */
using System;

namespace Evdavik.Destiny
{
	/// <summary>
	/// Normal distribution with parameters mu and sigma.
	/// </summary>
	public class NormalDistribution : IDistribution
	{
        protected Generator m_Generator;
        protected double m_mu;
        protected double m_sigma;

        #region Constructor
        public NormalDistribution()
        {
            m_Generator = Randomizer.GetDefaultGenerator();
            m_sigma=1;
        }

        /// <summary>
        /// Sigma 0 yields a Constant built from mu, and mu 0 yields NormalDistributionMy0 so the Mu
        /// setter, which rejects zero, is never called; otherwise Mu is set before Sigma, so a
        /// negative or NaN sigma throws from the Sigma setter.
        /// </summary>
        public static IDistribution Create(double mu,double sigma)
        {
            if (sigma == 0)
                return new Constant(mu);
            else if (mu == 0)
                return new NormalDistributionMy0() { Sigma = sigma };
            else
                return new NormalDistribution() { Mu = mu, Sigma = sigma };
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

        public double Mu {
            get
            {
                return m_mu;
            }
            set
            {
                m_mu = value;
                // Zero, NaN and infinite values are rejected; zero-mean cases go to
                // NormalDistributionMy0, whose draws never read m_mu.
                if (m_mu == 0 || double.IsNaN(m_mu) || double.IsInfinity(m_mu))
                    throw new InvalidOperationException("EW = 0; Use SchadensverteilungMy0 instead");
            }
        }
		public double Sigma
        {
			get 
            {
				return m_sigma;
			}
			set 
            {
				m_sigma = value;
                // Sigma must be a finite positive number; zero means a constant, which Create
                // handles separately.
                if (m_sigma<=0 || double.IsNaN(m_sigma) || double.IsInfinity(m_sigma))
                    throw new InvalidOperationException("Sigma <= 0; Invalid Parameter or Konstant Distribution");
			}
		}
        #endregion

        #region IDistribution-Member

        /// <summary>
        /// The lock on the generator covers only the uniform draw, so distributions sharing one
        /// generator serialise their NextDouble calls while the quantile runs unlocked.
        /// </summary>
        public virtual double DrawLocked()
        {
            double u;
            lock (m_Generator)
            {
                u = m_Generator.NextDouble();
            }
            return norm.qnorm(u, m_mu, m_sigma);
        }
        public virtual double Draw()
        {
            return norm.qnorm(m_Generator.NextDouble(),m_mu,m_sigma);
        }
        /// <summary>
        /// No generator is used here; a level of 0.5 returns m_mu because qnorm(0.5) is 0.
        /// </summary>
        public virtual double Draw(double niveau)
        {
            return norm.qnorm(niveau,m_mu,m_sigma);
        }
        #endregion
	}

    /// <summary>
    /// bei negativen Werten wird Null eingesetzt
    /// </summary>
    public class NormalDistributionPositiv : NormalDistribution
    {
        #region IDistribution-Member
        /// <summary>
        /// Takes the standard quantile and applies m_mu and m_sigma itself, clamping anything below
        /// zero to 0; mu 1, sigma 2 and a standard quantile of -1 give -1, returned as 0.
        /// </summary>
        public override double DrawLocked()
        {
            double u;
            lock (m_Generator)
            {
                u = m_Generator.NextDouble();
            }
            double ret = m_mu + m_sigma * norm.qnorm(u);
            return (ret < 0 ? 0 : ret);
        }
        public override double Draw()
        {
            double ret = m_mu + m_sigma * norm.qnorm(m_Generator.NextDouble());
            return (ret < 0 ? 0 : ret);
        }
        public override double Draw(double niveau)
        {
            double ret = m_mu + m_sigma * norm.qnorm(niveau);
            return (ret < 0 ? 0 : ret);
        }
        #endregion
    }
    /// <summary>
    /// Standard normal distribution (mu = 0 sigma =1)
    /// </summary>
    public class StandardNormalDistribution : NormalDistribution
    {
        #region IDistribution-Member
        /// <summary>
        /// m_mu and m_sigma are ignored; unlike the other DrawLocked overrides, the lock is held
        /// while qnorm runs as well.
        /// </summary>
        public override double DrawLocked()
        {
            lock (m_Generator)
            {
                return norm.qnorm(m_Generator.NextDouble());
            }
        }
        public override double Draw()
        {
            return norm.qnorm(m_Generator.NextDouble());
        }
        public override double Draw(double niveau)
        {
            return norm.qnorm(niveau);
        }
        #endregion
    }

    /// <summary>
    /// Used by Create for zero mean: every draw is m_sigma times a standard quantile, and Mu is
    /// never set, so m_mu keeps its default 0 without tripping the setter.
    /// </summary>
    public class NormalDistributionMy0 : NormalDistribution
    {
        #region IDistribution-Member
        public override double DrawLocked()
        {
            double u;
            lock (m_Generator)
            {
                u = m_Generator.NextDouble();
            }
            return m_sigma * norm.qnorm(u);
        }
        public override double Draw()
        {
            return m_sigma * norm.qnorm(m_Generator.NextDouble());
        }
        public override double Draw(double niveau)
        {
            return m_sigma * norm.qnorm(niveau);
        }
        #endregion
    }

    /// <summary>
    /// NormalDistribution with Mu=0, negative values are replaced by zero
    /// </summary>
    public class NormalDistributionPositivMy0 : NormalDistribution
    {
        #region IDistribution-Member
        /// <summary>
        /// Same as NormalDistributionMy0 but negative results become 0, so every uniform value
        /// below 0.5 returns exactly 0.
        /// </summary>
        public override double DrawLocked()
        {
            double u;
            lock (m_Generator)
            {
                u = m_Generator.NextDouble();
            }

            double ret = m_sigma * norm.qnorm(u);
            return (ret<0?0:ret);
        }
        public override double Draw()
        {
            double ret = m_sigma * norm.qnorm(m_Generator.NextDouble());
            return (ret<0?0:ret);
        }
        public override double Draw(double niveau)
        {
            double ret = m_sigma * norm.qnorm(niveau);
            return (ret<0?0:ret);
        }
        #endregion
    }
}
