using System;
using System.CodeDom.Compiler;

namespace Evdavik.Destiny
{
	/// erneuter Multiplikativer Versuch
	public class SchadensverteilungMultiplikativIndexed:Schadensverteilung
	{
		/// <summary>
		/// The buffer slots of both factors are fixed here. Later changes to the dispensers' Index
		/// are not seen.
		/// </summary>
		protected readonly int m_schaden1;
		protected readonly int m_schaden2;
		protected readonly Destiny.Dispenser m_v1;
		protected readonly Destiny.Dispenser m_v2;
		public SchadensverteilungMultiplikativIndexed(Destiny.Dispenser v1,Destiny.Dispenser v2)
		{
			// A null dispenser is rejected, and so is one without an assigned slot (negative
			// Index).
			if (v1==null || v1.Index<0)
				throw new ArgumentException("SchadensverteilungMultiplikativIndexed.v1 < 0");
			if (v2==null || v2.Index<0)
				throw new ArgumentException("SchadensverteilungMultiplikativIndexed.v2 < 0");
			m_schaden1=v1.Index;
			m_schaden2=v2.Index;
			m_v1=v1;
			m_v2=v2;
		}

		#region Schadensverteilung Member
		/// <summary>
		/// Gibt an, ob es sich um eine konstante Verteilung handelt
		/// </summary>
		/// <value><c>true</c> if this instance is const; otherwise, <c>false</c>.</value>
		public override bool IsConst {
			// Constant only if both factors are constant.
			get { return m_v1.IsConst && m_v2.IsConst; }
		}

		public override double Draw()
		{
			throw new NotImplementedException();
		}

		public override double Draw(IDispensation param)
		{
			// Product of both factors' values in the current step, e.g. 2.0 and 1.5 give 3.0. Both
			// slots must be drawn before this one.
			return param[m_schaden1]*param[m_schaden2];
		}

		public override double Draw(double niveau)
		{
			throw new NotImplementedException();
		}

		/// <summary>
		/// der Vektor kann verbindliche Zufallszahlen für die Allokationen enthalten
		/// </summary>
		/// <param name="sample"></param>
		public override void DrawSample(IDispensation sample)
		{
			// The result goes into this distribution's own slot.
			sample[Index]=Draw(sample);
		}

		/// <summary>
		/// Schreibt einen Text für die Beschreibung des Modells in die übergebene TextStream
		/// </summary>
		/// <param name="writer"></param>
		public override void Dump(IndentedTextWriter writer)
		{
			writer.WriteLine(name+"=Multiplikativ verknüpfter Schaden");
			writer.Indent++;
			// Prints slot numbers, not names.
			writer.WriteLine("[{0}]*[{1}]",m_schaden1,m_schaden2);
			writer.Indent--;
		}
		/// <summary>
		/// Returns the result of an ToString() call, helpful for debugging
		/// </summary>
		/// <returns>A <see cref="System.String"/> that represents this instance.</returns>
		public override string ToString()
		{
			return string.Format("{2}=[{0}]*[{1}]",m_schaden1.ToString(), m_schaden2.ToString(), name);
		}
		
		public override double DistributionPossibility()
		{
			return 0.0;
		}
		
		public override int MinimumSample()
		{
			return 0;
		}
		#endregion
	}
}
