using System;
using System.CodeDom.Compiler;

namespace Evdavik.Destiny
{
	/// <summary>
	/// Scales every draw of the wrapped distribution by a constant factor.
	/// </summary>
	public class SchadensverteilungFactorized:Schadensverteilung
	{
		protected readonly Schadensverteilung m_schaden1;
		protected readonly double m_Factor;

		public SchadensverteilungFactorized(Schadensverteilung v1,double Factor)
		{
			m_schaden1=v1;
			m_Factor=Factor;
		}

		#region Schadensverteilung Member

		public override double Draw()
		{
			// A factor of 1.1 turns a loss of 1000 into 1100. A factor of 0 always gives 0.
			return m_schaden1.Draw()*m_Factor;
		}

		public override double Draw(double niveau)
		{
			// The same niveau goes to the wrapped distribution, and only its result is scaled.
			return m_schaden1.Draw(niveau)*m_Factor;
		}
		
		
		/// <summary>
		/// Schreibt einen Text für die Beschreibung des Modells in die übergebene TextStream
		/// </summary>
		/// <param name="writer"></param>
		public override void Dump(IndentedTextWriter writer)
		{
			writer.WriteLine(name+"=Multiplikativ verknüpfter Schaden");
			writer.Indent++;
			m_schaden1.Dump(writer);
			writer.WriteLine(string.Format("Konstante: {0} :",this.m_Factor));
			writer.Indent--;
		}
		/// <summary>
		/// Returns the result of an ToString() call, helpful for debugging
		/// </summary>
		/// <returns>A <see cref="System.String"/> that represents this instance.</returns>
		public override string ToString()
		{
			return string.Format("{2}=[{0}]*[{1}]",m_schaden1.ToString(), this.m_Factor.ToString(), name);
		}
		
		/// <summary>
		/// Passed through unchanged, because scaling does not alter them.
		/// </summary>
		public override double DistributionPossibility()
		{
			return m_schaden1.DistributionPossibility();
		}
		
		public override int MinimumSample()
		{
			return m_schaden1.MinimumSample();
		}
		#endregion
	}
}
