using System;
using System.Collections.Generic;

namespace Evdavik.Destiny 
{
	/// <summary>
	/// enthält verbindliche Zufallszahlen für Sampler,
	/// lokal Sampler haben einen Index für Bufferzugriff
	/// </summary>
	public interface IDispensationBuffer
	{
		/// <summary>
		/// enthält für jede Periode den gültigen Sample eines Iterations-Schritts
		/// </summary>
		IList<IPoll> PeriodicPolls { get; set; }
	    /// <summary>
		/// Anzahl der bereits gültigen Perioden (damit bei Ziehung der Startmenge nur dafür Samples erzeugt werden)
		/// </summary>
		int NegPeriods { get; set; }
		/// <summary>
		/// Only readable here, while NegPeriods and PeriodicPolls can also be set.
		/// </summary>
		int Period { get; }
	}
}
