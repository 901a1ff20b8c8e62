using System;


namespace Evdavik.Destiny {
	/// <summary>
	/// enthält die tatsächlich gezogenen Zufallszahlen
	/// - bereits transformiert, sollte möglichst kompakt sein, Sampler
	/// handhaben ihre Information selbst
	/// </summary>
	public interface IPoll
	{
		/// <summary>
		/// Gibt die Zufallszahl zurück
		/// </summary>
		/// <param name="index">Spezifiziert den Index der Zufallszahl</param>
		/// <returns>double-Zufallszahl</returns>
		double this[int index] {get; }
		
		/// <summary>
		/// Gibt die im Poll enthaltenen Sampler-Instanzen zurück
		/// </summary>
		/// <value>Sampler[]</value>
		ISampler[]
			RandomSample { get; }
	}
}
