/*
 * Adds a Rest fraction to the triangular illustration it inherits. Rest appears as a percentage in
 * the description and after a semicolon in the HTML formula. Validation appends range checks to
 * the base messages.
 */
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace Evdavik.Distribution
{
	[XmlType("TriangularRest")]
	public class IllustrateDreieckRest : IllustrateDreieck
	{
		private double m_Rest = 0;

		public override string Description(teldarel.common.currency currency)
		{
			// With the 0.#% format a Rest of 0.5 prints as 50% and 0.125 as 12.5%.
			return String.Format("{0} {1}={2:0.#%}", base.Description(currency), GlobalRes.Localized.Strings["Szenario.Dreieck.Rest"], Rest);
		}

		public override string HtmlFormula()
		{
			return String.Format("<html><span style='font-family:symbol'>D</span>({0},{1},{2};{3})</html>", Min, Mod, Max, m_Rest);
		}

		public double Rest
		{
			get { return m_Rest; }
			set
			{
				if (m_Rest != value)
				{
					m_Rest = value;
					OnPropertyChanged("Rest");
				}
			}
		}

		public override string Validate()
		{
			List<string> l = new List<string>();

			l.Add(base.Validate());

			if (Rest < 0)
				l.Add("Rest < 0");
			// Both bounds are inclusive, so 0 and 0.5 pass while 0.51 adds "Rest > 50%".
			if (Rest > 0.5)
				l.Add("Rest > 50%");

			return String.Join("\r\n", l.ToArray());
		}
	}
}
