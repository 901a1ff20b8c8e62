using System;

namespace Evdavik.Destiny
{
    /// <summary>
    /// Exponentially distributed random numbers.
    /// </summary>
    public class ExponentialDistribution : IDistribution
    {
        /// <summary>
        /// Source of the uniform numbers; DrawLocked also locks on this instance, so it must not be
        /// null.
        /// </summary>
        private Generator m_Generator;
        /// <summary>
        /// Rate parameter, always greater than zero when set through the Lambda property.
        /// </summary>
        private double lambda;
        /// <summary>
        /// Cached -1/lambda so NextDouble avoids a division per draw; it must be refreshed whenever
        /// lambda changes.
        /// </summary>
        private double negativeMean;

        #region Properties

        /// <summary>
        /// the Generator of the random Number
        /// </summary>
        public Generator Generator
        {
            get
            {
                return m_Generator;
            }
            set
            {
                m_Generator = value;
            }
        }

        /// <summary>
        /// Lambda Parameter in the exponential Distribution
        /// </summary>
        public double Lambda
        {
            get
            {
                return lambda;
            }
            set
            {
                // Non-positive values are ignored silently and the previous lambda is kept, so no
                // exception is raised.
                if (IsValidLambda(value))
                {
                    this.lambda = value;
                    this.UpdateHelpers();
                }
            }
        }
        #endregion

        #region Constructoren

        public ExponentialDistribution() : this(new StandardGenerator())
        {
        }

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="generator">Generator to used</param>
        public ExponentialDistribution(Generator generator)
        {
            this.m_Generator = generator;
            this.lambda = 1.0;
            this.UpdateHelpers();
        }

        /// <summary>
        /// This constructor and the next one assign lambda directly, bypassing IsValidLambda, so
        /// zero or negative rates are accepted here.
        /// </summary>
        public ExponentialDistribution(double Lambda) : this()
        {            
            this.lambda = Lambda;
            this.UpdateHelpers();
        }
        
        /// <summary>
        /// Create an exponentially distributed Random Number Generator
        /// </summary>
        /// <param name="Lambda">the rate parameter</param>
        /// <param name="generator">Generator to used</param>
        public ExponentialDistribution(double Lambda, Generator generator) : this(generator)
        {
            this.lambda = Lambda;
            this.UpdateHelpers();
        }

        #endregion

        /// <summary>
        /// checks for validity before assigning a new value to the 'lambda' parameter.
        /// </summary>
        /// <param name="value">the value to check</param>
        /// <returns>true if the value can be assigned, false if not.</returns>
        public bool IsValidLambda(double value)
        {
            return value > 0.0;
        }

        private void UpdateHelpers()
        {
            // Example: lambda = 2 gives negativeMean = -0.5, so a mean draw of 1/lambda = 0.5.
            this.negativeMean = -1.0 / lambda;
        }
        /// <summary>
        /// This is the actual random number generator. It generates pseudo random numbers
        /// which have an exponential distribution with parameter lambda.
        /// </summary>
        /// <returns>An exponential random variable</returns>
        public double NextDouble()
        {
            // Inverse-transform sampling: -ln(1-U)/lambda. Using 1-U keeps the argument of Log
            // above zero when the generator returns 0. Example: U = 0.5, lambda = 2 gives ln 2 / 2
            // ≈ 0.347.
            return negativeMean * Math.Log(1.0 - this.Generator.NextDouble());
        }

        #region IDistribution-Member

        public double Draw()
        {
            return this.NextDouble();
        }
        /// <summary>
        /// No quantile path is provided, so wrappers that call Draw(niveau) on this distribution
        /// will throw.
        /// </summary>
        public double Draw(double niveau)
        {
            throw new NotSupportedException();
        }
        public double DrawLocked()
        {
            // Locks the generator itself, so other users locking the same generator object are
            // serialised with this draw.
            lock (m_Generator)
            {
                return this.NextDouble();
            }
        }
        #endregion
    }
}
