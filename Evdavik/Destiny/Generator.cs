using System;

namespace Evdavik.Destiny
{
	/// <summary>
	/// Quelle gleichverteilter Zufallszahlen in [0,1). Ein Referenztyp, weil DrawLocked auf der
	/// Instanz sperrt.
	/// </summary>
	public abstract class Generator
	{
		public abstract double NextDouble();
	}

	/// <summary>
	/// Generator über System.Random. Jede Instanz bekommt einen eigenen Startwert, damit zwei im
	/// selben Takt erzeugte Generatoren nicht dieselbe Folge liefern.
	/// </summary>
	public class StandardGenerator : Generator
	{
		private static readonly Random s_seeds = new Random();
		private readonly Random m_random;

		public StandardGenerator()
		{
			lock (s_seeds)
				m_random = new Random(s_seeds.Next());
		}

		public override double NextDouble()
		{
			return m_random.NextDouble();
		}
	}

	/// <summary>
	/// Hält den gemeinsamen Standard-Generator der Verteilungen.
	/// </summary>
	public static class Randomizer
	{
		private static readonly Generator m_default = new StandardGenerator();

		public static Generator GetDefaultGenerator()
		{
			return m_default;
		}
	}
}
