using System;

namespace Evdavik.Destiny
{
	/// <summary>
	/// Normalverteilt bis zum (1-grenze)-Quantil, darüber ein Pareto-Ende mit Exponent potenz.
	/// Die Dichte ist an der Grenze stetig.
	/// </summary>
	public class SchadensverteilungParetoNormal : Schadensverteilung
	{
		protected readonly double m_ew;
		protected readonly double m_dev;
		protected readonly double m_potenz;
		protected readonly double m_grenze;

		public SchadensverteilungParetoNormal(double ew, double dev, double potenz, double grenze)
		{
			m_ew = ew;
			m_dev = dev;
			m_potenz = potenz;
			m_grenze = grenze;
		}

		public override double Draw()
		{
			return Draw(m_Generator.NextDouble());
		}

		public override double Draw(double niveau)
		{
			return Quantil(niveau, m_ew, m_dev, m_potenz, m_grenze);
		}

		/// <summary>
		/// Oberhalb der Grenze x0: P(X>x) = grenze*(1+(x-x0)/s)^-potenz mit s so, dass die
		/// Dichte bei x0 der Normaldichte gleicht.
		/// </summary>
		internal static double Quantil(double niveau, double ew, double dev, double potenz, double grenze)
		{
			if (niveau <= 1 - grenze)
				return norm.qnorm(niveau, ew, dev);
			double x0 = norm.qnorm(1 - grenze, ew, dev);
			double s = grenze * potenz / norm.dnorm(x0, ew, dev);
			return x0 + s * (Math.Pow((1 - niveau) / grenze, -1 / potenz) - 1);
		}

		public override string ToString()
		{
			return string.Format("{0}=N({1};{2}), ab {3:0.##%}-Quantil Pareto Potenz {4}", name, m_ew, m_dev, m_grenze, m_potenz);
		}
	}
}
