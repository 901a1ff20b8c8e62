using System;

namespace Evdavik.Destiny {
/// <summary>
/// ubergibt den verbindlichen Zufall an die Traversierungsfunktion des Freiheitsbaums
/// </summary>
	public interface IDispensation
	{
		int Period {get;}
		int thread {get;}
		/// <summary>
		/// Gets the num periods.
		/// </summary>
		/// <value>The num periods.</value>
		int PosPeriods {get;}
		int NegPeriods {get;}
		
		/// <summary>
		/// Value at Index in the current period. The two-argument form addresses a given period.
		/// </summary>
		double this[int Index] {get; set; }
		double this[int period, int Index] {get; set; }
		IPoll Poll(int period);
		IPoll CurrentPoll {get;}
	}
}
