/*
 * A triangular distribution built directly on IDistribution by inverse transform. Draw and
 * DrawLocked each take one uniform number and pass it to Draw(niveau). DrawLocked holds the
 * generator's lock only while taking that number.
 */
using System;

namespace Evdavik.Destiny
{
	/// <summary>
	/// Dreiecksverteilung zwischen Min und Max mit dem wahrscheinlichsten Wert Mod.
	/// </summary>
	public class TriangularDistribution : IDistribution
	{
		protected Generator m_Generator;
		protected readonly double m_min;
		protected readonly double m_mod;
		protected readonly double m_max;

		public TriangularDistribution(double min, double mod, double max)
		{
			m_Generator = Randomizer.GetDefaultGenerator();
			m_min = min;
			m_mod = mod;
			m_max = max;
		}

		public Generator Generator
		{
			get { return m_Generator; }
			set { m_Generator = value; }
		}

		public double Draw()
		{
			return Draw(m_Generator.NextDouble());
		}
		/// <summary>
		/// Inverse Verteilungsfunktion; bei Min = Max ist das Ergebnis Min.
		/// </summary>
		public double Draw(double niveau)
		{
			double breite = m_max - m_min;
			// The left branch applies while niveau is below (mod-min)/(max-min), the share of area
			// left of the mode. For example, with min 0, mod 2, max 10 and niveau 0.1, 0.1*10 = 1
			// is below 2, so the result is sqrt(1*2), about 1.41.
			if (niveau * breite < m_mod - m_min)
				return m_min + Math.Sqrt(niveau * breite * (m_mod - m_min));
			return m_max - Math.Sqrt((1 - niveau) * breite * (m_max - m_mod));
		}
		public double DrawLocked()
		{
			double u;
			lock (m_Generator)
			{
				u = m_Generator.NextDouble();
			}
			return Draw(u);
		}

		public override string ToString()
		{
			return string.Format("Dreieck({0};{1};{2})", m_min, m_mod, m_max);
		}
	}
}
