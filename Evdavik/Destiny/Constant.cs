/*
 * A Schadensverteilung that ignores its generator and any level: both Draw overloads return the
 * value given to the constructor.
 */
using System;

namespace Evdavik.Destiny
{
	/// <summary>
	/// Keine Zufallsgrösse: jede Ziehung liefert den Wert.
	/// </summary>
	public class Constant : Schadensverteilung
	{
		public static readonly Constant Zero = new Constant(0.0);

		protected readonly double m_value;

		public Constant(double value)
		{
			m_value = value;
		}

		/// <summary>
		/// True here makes the base report AllocationType Drawing together with Constant.
		/// </summary>
		public override bool IsConst {
			get { return true; }
		}

		public override double Draw()
		{
			return m_value;
		}

		public override double Draw(double niveau)
		{
			return m_value;
		}

		public override string ToString()
		{
			return string.Format("{0}=Konstante {1}", name, m_value);
		}
	}
}
