/*
 * Holds ew and DevAbsolute as Cabinet objects rather than numbers, so Description and HtmlFormula
 * return empty strings and Erwartungswert returns NaN. The instance counts as empty when either
 * Cabinet reports IsNullOrEmpty. Both setters raise change notification on every assignment, even
 * when the same object is assigned again.
 */
using System;
using System.Xml.Serialization;

namespace Evdavik.Distribution
{
	public class VerteilungMetaNormal : Illustration
	{
		public VerteilungMetaNormal()
		{
		}

		public override string Description(teldarel.common.currency currency)
		{
			return String.Empty;
		}

		public override string HtmlFormula()
		{
			return String.Empty;
		}

		public override double Erwartungswert()
		{
			return Double.NaN;
		}

		public override bool IsEmpty()
		{
			if (ew.IsNullOrEmpty() || DevAbsolute.IsNullOrEmpty())
				return true;
			else
				return false;
		}

		private Cabinet m_DevAbsolute = new Cabinet();
		public Cabinet DevAbsolute
		{
			get { return m_DevAbsolute; }
			set
			{
				m_DevAbsolute = value;
				OnPropertyChanged("DevAbsolute");
			}
		}
		
		private Cabinet m_ew = new Cabinet();
		public Cabinet ew
		{
			get { return m_ew; }
			set
			{
				m_ew = value;
				OnPropertyChanged("ew");
			}
		}
	}
}
