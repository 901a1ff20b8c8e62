using System;

namespace Evdavik.Destiny
{
	/// <summary>
	/// Poisson-verteilte Anzahlen zum Parameter Lambda.
	/// </summary>
	public class PoissonRandom
	{
		protected readonly double m_lambda;
		protected readonly Generator m_Generator;

		public PoissonRandom(double lambda)
		{
			m_lambda = lambda;
			m_Generator = Randomizer.GetDefaultGenerator();
		}

		public double Lambda
		{
			get { return m_lambda; }
		}

		public int Next()
		{
			int anzahl = 0;
			// Inversion in Teilen bis 500, so bleibt exp(-teil) im Bereich eines double; die Summe
			// unabhängiger Poisson-Zahlen ist Poisson-verteilt zur Summe der Teile.
			for (double rest = m_lambda; rest > 0; rest -= 500)
			{
				double teil = Math.Min(rest, 500);
				double p = Math.Exp(-teil);
				double summe = p;
				double u = m_Generator.NextDouble();
				int k = 0;
				while (u > summe && p > 0)
				{
					k++;
					p *= teil / k;
					summe += p;
				}
				anzahl += k;
			}
			return anzahl;
		}
	}

	/// <summary>
	/// Eintritt eines Ereignisses mit fester Wahrscheinlichkeit.
	/// </summary>
	public class Occurence
	{
		protected readonly double m_probability;
		protected readonly Generator m_Generator;

		public Occurence(double probability)
		{
			m_probability = probability;
			m_Generator = Randomizer.GetDefaultGenerator();
		}

		public bool GenerateOccurence()
		{
			return m_Generator.NextDouble() < m_probability;
		}
	}
}
