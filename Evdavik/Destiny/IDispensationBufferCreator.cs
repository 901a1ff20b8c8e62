using System;

namespace Evdavik.Destiny 
{
/// <summary>
/// Übergabeparameter, damit von der Verteilungsklasse ein Buffer angelegt wird.
/// @see ISampleBufferProvider
/// </summary>
	public interface IDispensationBufferCreator
	{
		/// <summary>
		/// die aktuelle Periode, Hinweis für Zufallszahlenerzeugnung (i.e sequenzielle Berechnung von PensionBonus)
		/// </summary>
		int Period { get; set; }
		/// <summary>
		/// an threaded rng only
		/// </summary>
		int thread { get; }
	}
}
