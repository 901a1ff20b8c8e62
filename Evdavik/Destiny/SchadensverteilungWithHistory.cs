/*
 * Wraps an allocator with a skip count and a per-period bit history sized at construction. Both
 * plain Draw overloads throw NotImplementedException, so this class yields no sample through them.
 */
using System;
using System.Collections;

namespace Evdavik.Destiny 
{
	public class SchadensverteilungWithHistory:Schadensverteilung
	{
		protected readonly IAllocator m_schaden;
		protected readonly int m_Skip;
		protected readonly BitArray m_history;
		protected readonly int m_period;

		public SchadensverteilungWithHistory(IAllocator s,int SkipAfterOccurence,int MaxPeriods):base()
		{
			// A skip count of zero or less is rejected, so 1 is the smallest accepted value.
			if (SkipAfterOccurence<=0)
				throw new ArgumentException("Class SchadensverteilungWithHistory Should not be used, if SkipAfterOccurence<=0");
			m_schaden=s;
			m_Skip=SkipAfterOccurence;
			// Holds one bit per period, MaxPeriods bits in all, each starting false; a negative
			// MaxPeriods makes BitArray throw.
			m_history=new BitArray(MaxPeriods);
			m_period=-1;
		}

		public override double Draw()
		{
			throw new NotImplementedException("call Next() for this class");
		}
		/// <summary>
		/// Ermittelt einen pseudozufälligen Schadenbetrag
		/// </summary>
		/// <param name="niveau">Spezifiziert das Sicherheitsniveau für die Zufallszahl</param>
		/// <returns>double-Zufallszahl</returns>
		public override double Draw(double niveau)
		{
			throw new NotImplementedException("call Next() for this class");
		}

	}
}
