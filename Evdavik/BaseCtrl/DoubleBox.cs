using System;
using System.ComponentModel;
using System.Globalization;
using System.Windows.Forms;
using teldarel.common;

namespace Evdavik.BaseCtrl
{
	/// <summary>
	/// Textfeld für eine Zahl. Beim Validieren wird der Text gelesen, gegen die Grenzen geprüft und
	/// als Value übernommen; ein leeres Feld gibt EmptyStringValue. Fehler zeigt der ErrorProvider.
	/// </summary>
	public class DoubleBox : TextBox
	{
		public delegate void ValueValidatedEventHandler(double newvalue);

		/// <summary>
		/// Nur wenn sich der Wert durch eine Eingabe geändert hat.
		/// </summary>
		public event ValueValidatedEventHandler ValueValidated;

		private double m_value = double.NaN;
		private double m_EmptyStringValue = double.NaN;
		private currency m_format;

		public DoubleBox()
		{
			MinValue = double.MinValue;
			MaxValue = double.MaxValue;
		}

		public ErrorProvider ErrorProvider { get; set; }

		public double MinValue { get; set; }
		public double MaxValue { get; set; }
		public bool MinExclusive { get; set; }
		public bool MaxExclusive { get; set; }

		public double EmptyStringValue
		{
			get { return m_EmptyStringValue; }
			set { m_EmptyStringValue = value; }
		}

		/// <summary>
		/// Zahlenformat der Anzeige, ohne Einheit; null zeigt die Zahl im Format der Kultur.
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public currency Format
		{
			get { return m_format; }
			set
			{
				m_format = value;
				ShowValue();
			}
		}

		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public double Value
		{
			get { return m_value; }
			set
			{
				m_value = value;
				ShowValue();
			}
		}

		private static bool Same(double a, double b)
		{
			return a == b || (double.IsNaN(a) && double.IsNaN(b));
		}

		private void ShowValue()
		{
			if (Same(m_value, m_EmptyStringValue) || double.IsNaN(m_value))
				Text = string.Empty;
			else if (m_format != null)
				Text = m_format.format(m_value, NumberFormatFlag.NF_WITHOUT_UNIT);
			else
				Text = m_value.ToString(CultureInfo.CurrentCulture);
		}

		/// <summary>
		/// Liest den Text; false mit Meldung, wenn er keine Zahl ist oder die Grenzen verletzt.
		/// </summary>
		private bool ParseText(out double value, out string error)
		{
			error = null;
			string s = Text.Trim();
			if (s.Length == 0)
				value = m_EmptyStringValue;
			else if (m_format != null ? !m_format.TryParse(s, out value) : !double.TryParse(s, NumberStyles.Float | NumberStyles.AllowThousands, CultureInfo.CurrentCulture, out value))
			{
				error = "Keine gültige Zahl";
				return false;
			}
			if (value < MinValue || (MinExclusive && value == MinValue))
				error = string.Format("Der Wert muss größer {0}{1} sein", MinExclusive ? "" : "oder gleich ", MinValue);
			else if (value > MaxValue || (MaxExclusive && value == MaxValue))
				error = string.Format("Der Wert muss kleiner {0}{1} sein", MaxExclusive ? "" : "oder gleich ", MaxValue);
			return error == null;
		}

		protected override void OnValidating(CancelEventArgs e)
		{
			base.OnValidating(e);
			double value;
			string error;
			if (!ParseText(out value, out error))
			{
				if (ErrorProvider != null) ErrorProvider.SetError(this, error);
				e.Cancel = true;
				return;
			}
			if (ErrorProvider != null) ErrorProvider.SetError(this, string.Empty);
			bool changed = !Same(value, m_value);
			Value = value;
			if (changed && ValueValidated != null) ValueValidated(value);
		}
	}
}
