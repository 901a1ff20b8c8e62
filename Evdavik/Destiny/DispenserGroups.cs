using System;
using System.Collections.Generic;

namespace Evdavik.Destiny
{
	/// <summary>
	/// Gruppe je Dispenser-Name; Namen wie in Destiny ohne Gross-/Kleinschreibung.
	/// </summary>
	public class DispenserGroups
	{
		public readonly Dictionary<string, DispenserItem> items = new Dictionary<string, DispenserItem>(StringComparer.InvariantCultureIgnoreCase);
	}

	public class DispenserItem
	{
		public string group;
	}
}
