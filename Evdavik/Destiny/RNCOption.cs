namespace Evdavik.Destiny 
{
/// <summary>
	/// Schalter für den Umgang mit Zufallszahlen in der Simulation
	/// </summary>
	public enum RNCOption
	{
		//! Zufallszahlen werden tatsächlich erzeugt 
		None=0,
		/// <summary>
		/// nur die Spezifikation des Zufallszahlen werden generiert,
		/// d.h. es wird sofern ein Directory definiert ist (@see RNCPath)
		/// für jede angeforderte Verteilung eine Schema-Datei angelegt.
		/// Das Format hängt vom verwendeteten Generator ab.
		/// </summary>
		Save=1,
		/// <summary>
		/// Es wird folgende Zufallszahlen für die Verteilung
		/// aller schema-Dateien (@see save) im angegebenen Directory
		/// (sofern definiert @see RNCPath) gelesen. Es wird ein ensprechender
		/// Generator automatisch bereitgestellt
		/// </summary>
		Load=2
	}
}
