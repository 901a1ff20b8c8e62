/*
 * A uniform distribution mapped linearly from a level. Draw feeds a generator number into
 * Draw(niveau), which returns start + width*niveau. For example, start 10, width 5 and niveau 0.4
 * give 12.
 */
using System;

namespace Evdavik.Destiny
{
	/// <summary>
	/// Gleichverteilt auf [start, start+width].
	/// </summary>
	public class SchadensverteilungIntervall : Schadensverteilung
	{
		protected readonly double m_start;
		protected readonly double m_width;

		public SchadensverteilungIntervall(double start, double width)
		{
			m_start = start;
			m_width = width;
		}

		public override double Draw()
		{
			return Draw(m_Generator.NextDouble());
		}

		public override double Draw(double niveau)
		{
			return m_start + m_width * niveau;
		}

		public override string ToString()
		{
			return string.Format("{0}=Gleichverteilt [{1};{2}]", name, m_start, m_start + m_width);
		}
	}
}
