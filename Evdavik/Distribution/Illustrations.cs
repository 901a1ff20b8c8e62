/*
 * Defines the concrete distribution parameter sets: a fixed value, a triangular distribution, a
 * uniform distribution with three input modes, log-normal and normal-with-Pareto variants built on
 * IllustrateNormal, and meta variants whose parameters are Cabinet objects rather than numbers.
 * Numeric setters store into backing fields and raise PropertyChanged through the base
 * OnPropertyChanged only when the value differs, while the Cabinet setters raise it on every
 * assignment. XmlType attributes fix the element names used for XML serialization. Callers check a
 * parameter set with Validate and IsEmpty, and summarize it with Erwartungswert, Description and
 * HtmlFormula; IDistributionControl hands an Illustration together with a NumberFormatCluster to a
 * control.
 */
using System.Collections.Generic;
using System.Linq;
using System.ComponentModel;
using System.Xml;
using System.Xml.Serialization;
using teldarel.common;
using Evdavik.GlobalRes;

namespace Evdavik.Distribution
{
    /// <summary>
    /// Macht aus einem einfachen Wert eine Verteilungsillustration mit unendlich kleiner Varianz.
    /// Wird z.B. von der Ereignisbasierten Risikoanalyse verwendet um einmaligen Ergebnisse nach
    /// monte Carlo als festen Wert darzustellen.
    /// </summary>
    [XmlType("Fix")]
    public class IllustrateFix : Illustration {
        protected double m_hoehe;
        public override string Description(currency currency) {
          // Prepends the localized label to the currency-formatted value, so the text depends on
          // both the current localization and the given currency.
          return string.Format("{0} {1}", Localized.Strings["Szenario.Fix"], currency.format(hoehe));
        }
        public override string HtmlFormula() {
            // Returns the bare number via ToString in the current culture, without currency
            // formatting or an HTML wrapper.
            return this.m_hoehe.ToString();
        }

        public override double Erwartungswert()
        {
            return this.hoehe;
        }

        public override bool IsEmpty()
        {
            // The NaN test is needed because NaN == 0 is false, so a NaN value would otherwise
            // count as filled; the non-short-circuit | evaluates both tests.
            return this.hoehe == 0 | double.IsNaN(this.hoehe);
        }
        /// <summary>
        /// die Höhe der Balken/Streifen
        /// </summary>
        public double hoehe {
            get { return this.m_hoehe; }
            set {
                // Because NaN != NaN, assigning NaN while already NaN still passes this test and
                // raises the event again.
                if (value != m_hoehe) {
                    m_hoehe = value;
                    OnPropertyChanged("hoehe");
                }
            }
        }
    }

    /// <summary>
    /// Triangular
    /// </summary>
    [XmlType("Triangular")]
    public class IllustrateDreieck : Illustration
    {
        /// <summary>
        /// All three fields start at 0, so a new instance is IsEmpty and passes Validate.
        /// </summary>
        private double m_Max;
        private double m_Min;
        private double m_Mod;
        public override string Description(currency currency)
        {
            LocalizedStrings loc = Localized.Strings;
            // Labels and values appear in the order Min, Mod, Max, each value currency-formatted.
            return string.Format("{0}, {1}={2},{3}={4},{5}={6}",
                loc["Szenario.Dreieck"],
                loc["Szenario.Dreieck.Min"], currency.format(this.Min),
                loc["Szenario.Dreieck.Hoehe"], currency.format(Mod),
                loc["Szenario.Dreieck.Max"], currency.format(Max));
        }
        public override string HtmlFormula()
        {
            // Lists the raw field values in the order Min, Mod, Max, without currency formatting.
            return string.Format(@"<html><span style='font-family:symbol'>D</span>({0},{1},{2})</html>", this.m_Min, this.m_Mod, this.m_Max);
        }
        public override string Validate()
        {
            // Collects one message per problem; joined with CRLF they give an empty string when
            // valid, as the base contract expects.
            List<string> fehler = new List<string>();
            if (double.IsNaN(this.m_Max)) fehler.Add("Max=n.def.");
            if (double.IsNaN(this.m_Mod)) fehler.Add("Plan=n.def.");
            if (double.IsNaN(this.m_Min)) fehler.Add("Min=n.def.");
            // Comparisons with NaN are false, so a NaN field yields only its n.def. message, not
            // an ordering message as well. Example: Min=5, Mod=3, Max=10 yields "Plan < Min".
            if (this.Mod < this.Min) fehler.Add("Plan < Min");
            if (this.Max < this.Mod) fehler.Add("Max < Plan");
            return string.Join("\r\n", fehler.ToArray());
        }

        public override double Erwartungswert()
        {
            // Mean of a triangular distribution; Min=0, Mod=3, Max=9 gives 12/3 = 4.
            return (this.Min + this.Mod + this.Max) / 3;
        }
        /// <summary>
        /// Prüft ob das Objekt leer ist, d.h. alle Werte 0 sind, Bezug f. Prüfung vor Speicherung
        /// </summary>
        public override bool IsEmpty()
        {
            // Unlike IllustrateFix, NaN values do not count as empty here; only all three fields
            // at exactly 0 do.
            return this.Min == 0 && this.Max == 0 && this.Mod == 0;
        }
        public double Max {
            get {
                return this.m_Max;
            }
            set {
                if (this.m_Max != value) {
                    this.m_Max = value;
                    OnPropertyChanged("Max");
                }
            }
        }
        public double Min {
            get {
                return this.m_Min;
            }
            set {
                if (this.m_Min != value) {
                    this.m_Min = value;
                    OnPropertyChanged("Min");
                }
            }
        }
        public double Mod {
            get {
                return this.m_Mod;
            }
            set {
                if (this.m_Mod != value) {
                    this.m_Mod = value;
                    OnPropertyChanged("Mod");
                }
            }
        }
        /// <summary>
        /// zum Einlesen des Modalwertes nach einem geänderten Schema
        /// </summary>
        [XmlElement("Plan")]
        public double? __Plan__
        {
            // The getter always yields null, so reading the property never exposes a value; it
            // exists only so that a Plan element found on load is routed into Mod.
            get { return null; }
            set
            {
                // A null value, such as a missing or empty element, leaves Mod unchanged.
                if (value.HasValue)
                    this.Mod = value.Value;
            }
        }
    }

    /// <summary>
    /// Meta-Distribution
    /// </summary>
    public class VerteilungMetaDreieck : Illustration
    {
        /// <summary>
        /// These fields may be null until a property getter creates a Cabinet, which Validate
        /// relies on.
        /// </summary>
        private Cabinet m_Max;
        private Cabinet m_Min;
        private Cabinet m_Mod;

        #region "Properties"
        
        public Cabinet Max
        {
            get
            {
                // Reading the property creates an empty Cabinet on demand, so callers never get
                // null from it, even after the setter stores null.
                if (m_Max == null) m_Max = new Cabinet();
                return m_Max;
            }
            set
            {
                // Unlike the numeric illustrations, there is no equality guard; every assignment,
                // including null, raises PropertyChanged.
                m_Max = value;
                OnPropertyChanged("Max");
            }
        }
        public Cabinet Min
        {
            get
            {
                if (m_Min == null) m_Min = new Cabinet();
                return m_Min;
            }
            set
            {
                m_Min = value;
                OnPropertyChanged("Min");
            }
        }
        public Cabinet Mod
        {
            get
            {
                if (m_Mod == null) m_Mod = new Cabinet();
                return m_Mod;
            }
            set
            {
                m_Mod = value;
                OnPropertyChanged("Mod");
            }
        }
        #endregion
        #region "Implementations of Illustration methods"
        public override string Description(currency currency)
        {
            return string.Empty;
        }

        public override string HtmlFormula()
        {
            // Formats the Cabinet objects by their string conversion; a null field formats as an
            // empty string.
            return string.Format(@"<html><span style='font-family:symbol'>D</span>({0},{1},{2})</html>", this.m_Min, this.m_Mod, this.m_Max);
        }
        public override string Validate()
        {
            List<string> fehler = new List<string>();
            // Checks the fields rather than the properties, since the getters would create a
            // Cabinet and hide the missing parameter.
            if (m_Max == null) fehler.Add("Max=n.def.");
            if (m_Mod == null) fehler.Add("Mod=n.def.");
            if (m_Min == null) fehler.Add("Min=n.def.");
            return string.Join("\r\n", fehler.ToArray());
        }
        public override double Erwartungswert()
        {
            // A meta distribution has no single expected value here, so NaN is returned and must
            // be handled by callers doing arithmetic.
            return double.NaN;
        }

        public override bool IsEmpty()
        {
            // Never counts as empty, whatever its Cabinets hold.
            return false;
        }
        #endregion
    }

    /// <summary>
    /// Gleichmäßige Verteilung, auch Boxplot (dann müsste sie besser Equal heißen
    /// </summary>
    [XmlType("Uniform")]
    public class IllustrateUniform : Illustration{
        /// <summary>
        /// Center of the distribution: in interval mode the midpoint, e.g. Min=2, Max=8 gives 2 + 3
        /// = 5; otherwise hoehe.
        /// </summary>
        public double CMitte() {
            if (this.interval) {
                return this.Min + ((this.Max - this.Min )/ 2);
            } else {
                return this.hoehe;
            }
        }
        /// <summary>
        /// gibt den Max-Wert der gegebenen Intervallgrenze zurück
        /// </summary>
        public double CMax() {
            // In interval mode the given bound wins; otherwise the bound is derived from center
            // and width.
            if (this.interval) {
                return this.Max;
            } else {
                return this.CMitte() + (this.CWidth() / 2);
            }
        }
        /// <summary>
        /// gibt den Min-Wert der gegeben intervallgrenze zurück
        /// </summary>
        public double CMin() {
            if (this.interval) {
                return this.Min;
            } else {
                return this.CMitte() - (this.CWidth() / 2);
            }
        }
        /// <summary>
        /// Full width: Max-Min for an interval, twice AbsStdAbw in absolute mode, or center times
        /// RelStdAbw times two in relative mode. Example: hoehe=100, RelStdAbw=0.1 gives width 20,
        /// so CMin=90 and CMax=110; with absolute and AbsStdAbw=5 the bounds are 95 and 105.
        /// </summary>
        public double CWidth() {
            if (this.interval) {
                return this.Max - this.Min;
            } else {
                if (this.absolute) {
                    return this.AbsStdAbw * 2;
                } else {
                    return this.CMitte() * this.RelStdAbw * 2;
                }
            }
        }
        /// <summary>
        /// interval takes precedence over absolute, matching the order of checks in the C methods.
        /// </summary>
        public override string Description(currency currency) {
          if (interval) {
            return string.Format("{2} Intervall {0}-{1}", currency.format(Min), currency.format(Max), Localized.Strings["Szenario.EqualCustom"]);
          }
          else if (absolute) {
            return string.Format("{2} {0} ± {1}", currency.format(hoehe), currency.format(AbsStdAbw), Localized.Strings["Szenario.EqualCustom"]);
          }
          else return string.Format("{2} {0} ± {1:0.#%}", currency.format(hoehe), RelStdAbw, Localized.Strings["Szenario.EqualCustom"]);
        }

        public override string HtmlFormula()
        {
            // Lists the stored Min and Max fields directly rather than CMin and CMax.
            return string.Format(@"[{0};{1}]", this.Min, this.Max);
        }

        public override double Erwartungswert()
        {
            return this.CMitte();
        }

        public override bool IsEmpty()
        {
            // Empty when both effective bounds are 0; in relative mode with hoehe=0 the width is
            // also 0, so any RelStdAbw gives an empty result.
            return this.CMin() == 0 & this.CMax() == 0;
        }
        /// <summary>
        /// Chooses between AbsStdAbw and RelStdAbw for the width; it is ignored while interval is
        /// true.
        /// </summary>
        private bool m_absolute;
        /// <summary>
        /// Angabe der Breite als absolute Abweichung des Mittelwertes oder als relative basierend auf Mittelwert
        /// </summary>
        public bool absolute {
            get { return this.m_absolute; }
            set {
                if (this.m_absolute != value) {
                    this.m_absolute = value;
                    OnPropertyChanged("absolute");
                }
            }
        }
        private double m_AbsStdAbw;
        /// <summary>
        /// absolute Standardabweichung(par)
        /// </summary>
        public double AbsStdAbw
        {
            get { return this.m_AbsStdAbw; }
            set {
                if (this.m_AbsStdAbw != value) {
                    this.m_AbsStdAbw = value;
                    OnPropertyChanged("AbsStdAbw");
                }
            }
        }

        private double m_hoehe;
        /// <summary>
        /// Die Höhe der Balken/Streifen, 
        /// </summary>
        public double hoehe {
            get { return this.m_hoehe; }
            set {
                if (value != m_hoehe) {
                    m_hoehe = value;
                    OnPropertyChanged("hoehe");
                }
            }
        }
        /// <summary>
        /// Chooses between the Min/Max bounds and the hoehe-plus-width form in every C method.
        /// </summary>
        private bool m_interval;
        /// <summary>
        /// Angabe als Verteilungsmittelpunkt plus Breite oder als Intervallgrenze (Max-Min)
        /// </summary>
        public bool interval {
            get { return this.m_interval; }
            set {
                if (this.m_interval != value) {
                    this.m_interval = value;
                    OnPropertyChanged("interval");
                }
            }
        }
        private double m_Max;
        /// <summary>
        /// Max-Wert des gegebenen Intervalls
        /// </summary>
        public double Max {
            get { return this.m_Max; }
            set {
                if (this.m_Max != value) {
                    this.m_Max = value;
                    OnPropertyChanged("Max");
                }
            }
        }
        private double m_Min;
        /// <summary>
        /// Min-Wert des gegebene Intervalls
        /// </summary>
        public double Min {
            get { return this.m_Min; }
            set {
                if (this.m_Min != value) {
                    this.m_Min = value;
                    OnPropertyChanged("Min");
                }
            }
        }
        /// <summary>
        /// Used only when interval and absolute are both false, as a fraction of the center.
        /// </summary>
        private double m_RelStdAbw;
        /// <summary>
        /// Relative Standardabweichung bzw. Unsicherheit(0..1) für Unc=0 wird der Mittelwert angenommen
        /// </summary>
        public double RelStdAbw {
            get { return this.m_RelStdAbw; }
            set {
                if (this.m_RelStdAbw != value) {
                    this.m_RelStdAbw = value;
                    OnPropertyChanged("RelStdAbw");
                }
            }
        }
        /// <summary>
        /// All fields keep their defaults, so a new instance is in relative center mode with
        /// hoehe=0 and is therefore IsEmpty.
        /// </summary>
        public IllustrateUniform() {
        }
	}

    [XmlType("LogNormal")]
    public class IllustrateLogNormal : IllustrateNormal
    {
        public override string Description(currency currency)
        {
            string loc = Localized.Strings["Szenario.LogNormal"];
            // Shows the inherited expected value ew together with either the absolute deviation
            // currency-formatted or the relative deviation as a percent, depending on Absolute.
            if (this.Absolute) return string.Format("{1}, Erwartungswert {3}, {2} {0}",
                    currency.format(this.DevAbsolute), loc, Localized.Strings["Szenario.Streuung"], currency.format(this.ew));
            else return string.Format("{1}, Erwartungswert {3}, {2} {0:0.#%}",
                    this.DevRelative, loc, Localized.Strings["Szenario.Streuung"], currency.format(this.ew));

        }
        public override string HtmlFormula()
        {
            // Shows ew followed by whichever deviation Absolute selects, as raw numbers.
            return string.Format(@"<html>LogN(<span style='font-family:symbol'>{0},{1}</span>)", this.ew, this.Absolute ? this.DevAbsolute : this.DevRelative);
        }
    }
    /// <summary>
    /// Meta für LogNormal.
    /// <seealso cref="VerteilungMetaNormal"/>
    /// </summary>
    public class VerteilungMetaLogNormal : VerteilungMetaNormal
    {
        #region "implementierte Methoden"
        /// <summary>
        /// Like the other meta types, supplies no description or formula text and NaN as expected
        /// value.
        /// </summary>
        public override string Description(currency currency)
        {
            return string.Empty;
        }
        public override string HtmlFormula()
        {
            return string.Empty;
        }
        public override double Erwartungswert()
        {
            return double.NaN;
        }
    #endregion
    }

    [XmlType("NormalPareto")]
    public class IllustrateNormalPareto : IllustrateNormal
    {
        /// <summary>
        /// Defaults are written to the fields directly, so construction raises no PropertyChanged.
        /// </summary>
        public IllustrateNormalPareto()
        {
            this.m_potenz = 3;
            this.m_grenze = 0.05;
        }

        public override string Description(currency currency)
        {
            // Extends the base normal description; grenze is shown as a percent, so the default
            // 0.05 appears as 5%.
            return string.Format("{0}, ab {1:0.#%}-Quantil Pareto Verteilt Potenz ={2}", base.Description(currency), this.grenze, this.potenz);
        }

        private double m_grenze;
        private double m_potenz;
        /// <summary>
        /// Wert zwischen 0 und 1, ab dem vom Ende weg die Normalverteilung in eine
        /// Paretoverteilung übergeht.
        /// </summary>
        public double grenze
        {
            get { return this.m_grenze; }
            set
            {
                if (this.m_grenze != value)
                {
                    this.m_grenze = value;
                    this.OnPropertyChanged("grenze");
                }
            }
        }
        public double potenz
        {
            get { return this.m_potenz; }
            set
            {
                if (this.m_potenz != value)
                {
                    this.m_potenz = value;
                    this.OnPropertyChanged("potenz");
                }
            }
        }
    }

    public class VerteilungMetaParetoNormal : VerteilungMetaNormal
    {
        /// <summary>
        /// Created eagerly, so grenze and potenz are non-null unless a caller assigns null.
        /// </summary>
        private Cabinet m_grenze = new Cabinet();
        private Cabinet m_potenz = new Cabinet();
        #region "implementierte Methoden"
        public override string Description(currency currency)
        {
            // Appends grenze and potenz to the base description by formatting the Cabinet objects
            // themselves.
            return string.Format("{0}, ab {1:0.#%}-Quantil Pareto Verteilt Potenz ={2}", base.Description(currency), this.grenze, this.potenz);
        }
        #endregion
        /// <summary>
        /// Wert zwischen 0 und 1, ab dem vom Ende weg die Normalverteilung in eine
        /// Paretoverteilung übergeht.
        /// </summary>
        public Cabinet grenze
        {
            get { return this.m_grenze; }
            set
            {
                this.m_grenze = value;
                this.OnPropertyChanged("grenze");
            }
        }
        public Cabinet potenz
        {
            get { return this.m_potenz; }
            set
            {
                // No equality guard, so every assignment raises PropertyChanged.
                this.m_potenz = value;
                this.OnPropertyChanged("potenz");
            }
        }

    }

    /// <summary>
    /// Implemented by controls that display or edit one Illustration, receiving it together with
    /// the NumberFormatCluster to format its numbers.
    /// </summary>
    public interface IDistributionControl
    {
        void SetParameter(Illustration param, NumberFormatCluster nfc);
    }
}
