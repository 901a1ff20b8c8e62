/*
 * Models a normal distribution by an expected value ew and a deviation, and the Absolute flag
 * chooses whether DevAbsolute or DevRelative counts. GetDevAbsolute and GetDevRelative convert
 * between the two forms on demand, and IsFix and IsEmpty test for zero spread. Each setter raises
 * a change notification only when the value actually changes. A write-only stdabw_ property maps
 * an stdabw XML element onto the active deviation field during deserialization.
 */
using System;
using System.Xml;
using System.Xml.Serialization;
using teldarel.common;
using System.Globalization;

namespace Evdavik.Distribution
{
	[XmlType("Normal")]
	public class IllustrateNormal : Illustration
	{
		private bool m_Absolute = false;
		private double m_DevAbsolute = 0;
		private double m_DevRelative = 0;
		private double m_ew = 0;

		public override string Description(teldarel.common.currency currency)
		{
			string s = GlobalRes.Localized.Strings["Szenario.Normal"];
			if (Absolute)
				return String.Format("{1}, Erwartungswert {3}, {2} {0}", currency.format(DevAbsolute), s, GlobalRes.Localized.Strings["Szenario.Streuung"], currency.format(ew));
			else
				return String.Format("{1}, Erwartungswert {3}, {2} {0:0.#%}", DevRelative, s, GlobalRes.Localized.Strings["Szenario.Streuung"], currency.format(ew));
		}

		public override string HtmlFormula()
		{
			return String.Format("<html>N({0},{1})</html>", m_ew, Absolute ? m_DevAbsolute : m_DevRelative);
		}

		public override double Erwartungswert()
		{
			return ew;
		}

		public double GetDevAbsolute()
		{
			// A relative deviation scales with ew, so ew 200 with DevRelative 0.1 gives 20.
			return Absolute ? DevAbsolute : ew * DevRelative;
		}

		public double GetDevRelative()
		{
			if (!Absolute)
				return DevRelative;
			else
			{
				// A zero ew has no finite ratio, so this throws; ew 200 with DevAbsolute 20 gives
				// 0.1.
				if (ew == 0d)
					throw new InvalidOperationException("relative deviation not computable");
				else
					return DevAbsolute / ew;
			}
		}

		/// <summary>
		/// Berechnet die quadratische relative Streuung. Löst eine 'InvalidOperationException' aus, wenn die relative Streuung nicht berechenbar ist.
		/// </summary>
		/// <returns>Die quadratische relative Abweichung</returns>
		public double GetDevRelativeSquared()
		{
			var rel = GetDevRelative();
			return rel * rel;
		}

		public override bool IsEmpty()
		{
			return IsFix() && ew == 0d;
		}

		public bool IsFix()
		{
			// Only the field selected by Absolute is tested, so the inactive one may hold any
			// value.
			return (Absolute && DevAbsolute == 0d) || (!Absolute && DevRelative == 0d);
		}

		public bool Absolute
		{
			get { return m_Absolute; }
			set
			{
				if (m_Absolute != value)
				{
					m_Absolute = value;
					OnPropertyChanged("Absolute");
				}
			}
		}

		public double DevAbsolute
		{
			get { return m_DevAbsolute; }
			set
			{
				if (m_DevAbsolute != value)
				{
					m_DevAbsolute = value;
					OnPropertyChanged("DevAbsolute");
				}
			}
		}

		public double DevRelative
		{
			get { return m_DevRelative; }
			set
			{
				if (m_DevRelative != value)
				{
					m_DevRelative = value;
					OnPropertyChanged("DevRelative");
				}
			}
		}

		public double ew
		{
			get { return m_ew; }
			set
			{
				if (m_ew != value)
				{
					m_ew = value;
					OnPropertyChanged("ew");
				}
			} 
		}

		[XmlAnyElement("stdabw")]
		public XmlElement[] stdabw_
		{
			// Returning null means no stdabw element is written on serialization.
			get { return null; }
			set
			{
				double stdabw;
				if (value != null && value.Length == 1 && double.TryParse(value[0].InnerText, NumberStyles.Float, NumberFormatInfo.InvariantInfo, out stdabw))
				{
					// The parsed value is treated as relative and is scaled by ew in absolute
					// mode, so the result depends on Absolute and ew having been read first.
					if (Absolute) DevAbsolute = ew * stdabw; else DevRelative = stdabw;
				}
			}
		}
	}
}
