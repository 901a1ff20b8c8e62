using System;

namespace Evdavik.Destiny 
{
	/// <summary>
	/// Flags that may be combined, e.g. inuse|nonzero is 3. Because unknown is 0 and sets no bit,
	/// test for the others with &amp;.
	/// </summary>
	[Flags]
	public enum SampleProperties
	{
		/// <summary>
		/// einschränkende Eigenschaften sind nicht bekannt
		/// </summary>
		unknown=0,
		/// <summary>
		/// wird im aktuellen Poll von Allokationsklassen in der Simulation
		/// verwendet, d.h. kann wegen SimulatneusEintritt oder optionaler
		/// Strukturen auch nicht genutzt werden, dann dispose Klassen für die 
		/// Messungen der Simulation verwenden (weil im Poll nicht enthalten)
		/// </summary>
		inuse=0x00000001,
		/// <summary>
		/// der Sampler liefert immer einen positiven Wert (d.h. CalculateSample
		/// wird überflüssig). Deshalb muss der Wert durch das Anfordern der
		/// Zufallszahl explizit auf Null gesetzt werden, wenn die Allokation
		/// nicht mehr angewandt wird (spart Aufrufoverhead)
		/// </summary>
		nonzero=0x00000002,
		/// <summary>
		/// das ist keine Zufallsgrösse, es handelt sich per Setzung immer
		/// um einen konstanten Wert ! Zum Zeitpunkt der Initialisierung sollten
		/// die entsprechend deklarierten Samplerklassen nicht mehr geändert werden,
		/// da sie nur ein Mal an alle Threads geschickt werden.
		/// </summary>
		constant=0x00000004,
	}
}
