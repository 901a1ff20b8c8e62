/*
 * Holds a package of projects together with package-wide settings (tax rate, equity, balance sum,
 * rates, discount, mode flags and number formats), and exposes them for XML serialization and data
 * binding. Numeric setters return early on an unchanged value; otherwise they store it and call
 * OnPropertyChanged, which marks the current document unsaved before notifying. The mode-flag
 * setters instead raise FlagChanging before the write and FlagChanged after it, so listeners see
 * the old state first and the new state second. Zeitreihe also raises ZeitreiheChanged in between,
 * and SEQ additionally raises PropertyChanged. The project list lives in m_projects, and
 * GewinnNachSteuern, SEquivalence and CE derive figures from the stored settings.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Xml.Serialization;
using Risikoaggregation.Annotations;
using Evdavik.BaseData;
using teldarel.common;

namespace Risikoaggregation.Data
{
    /// <summary>
    /// Serialized as the root element "ProjectPackage" with an empty namespace.
    /// </summary>
    [XmlRoot("ProjectPackage", Namespace = "", IsNullable = false)]
    public class ProjectPackage : XMLBasedDocument, INotifyPropertyChanged
    {
        /// <summary>
        /// Created once in the constructor and never replaced, so the Projects setter, AddProjekt
        /// and RemoveProjekt all mutate this same list.
        /// </summary>
        protected List<Project> m_projects;
        protected double m_globalkorr;
        protected double m_PlanGrenze;
        protected double m_Steuersatz;
        protected double m_eigenkapital;
        protected double m_bilanzsumme;

        /// <summary>
        /// Default share used by CE, for example bilanzsumme 1,000,000 gives CE 700,000.
        /// </summary>
        protected double m_CEShare = 0.7;

        protected bool m_planexpert;
        protected bool m_AlwaysTriangular;
        protected bool m_eintrittWkt;
        protected bool m_nosimulation;
        protected bool m_zeitreihe;
        protected bool m_SEQ;

        protected double m_diskont;
        protected double m_eigenkapitalkostensatz;

        public delegate void FlagChangedEventHandler(ProjectPackage pp);
        public delegate void FlagChangingEventHandler(ProjectPackage pp);
        public delegate void ZeitreiheChangedEventHandler(ProjectPackage pp);

        public event FlagChangedEventHandler FlagChanged;
        public event FlagChangingEventHandler FlagChanging;
        public event ZeitreiheChangedEventHandler ZeitreiheChanged;

        public simulergebnisse SumSim;

        protected double m_RMarktportfolio;
        protected double m_RLZ;

        protected double m_SA;
        protected double m_SAF1;
        protected double m_SAF2;
        protected double m_SAF3;

        protected NumberFormats m_formats;
        protected bool m_UseDvar;

        /// <summary>
        /// SAF1 and SAF2 are set to their current value 0 and raise nothing, but SAF3 = 1 differs
        /// from 0 and goes through OnPropertyChanged, so constructing a package also sets the
        /// current document's IsUnsaved.
        /// </summary>
        public ProjectPackage() : base(new DocTemplate())
        {
            m_projects = new List<Project>();
            m_planexpert = false;
            m_AlwaysTriangular = true;
            SAF1 = 0;
            SAF2 = 0;
            SAF3 = 1;
            m_PlanGrenze = 0.5;
            m_UseDvar = true;
            // Assigned through the property rather than the field so that OnCurrencyChanged gets
            // subscribed to the new formats.
            NumberFormats = new NumberFormats();
            m_formats.Add(new teldarel.common.currency());
            // The second format is the percent display: one digit and exponent -2, named
            // "percent".
            m_formats.Add(new teldarel.common.currency() { text = "%", digits = 1, exponent = -2, name = "percent" });
        }

        /// <summary>
        /// Persisted under the element name IgnoreWkt, so the XML name is independent of the
        /// property name.
        /// </summary>
        [XmlElement("IgnoreWkt")]
        public bool AlwaysTriangular
        {
            get => m_AlwaysTriangular;
            set
            {
                if (value == m_AlwaysTriangular) return;
                // Raised while the old value is still in place. Unlike the numeric properties,
                // this setter does not go through OnPropertyChanged.
                FlagChanging?.Invoke(this);
                m_AlwaysTriangular = value;
                FlagChanged?.Invoke(this);
            }
        }

        [XmlIgnore]
        public currency Currency => m_formats.currency;

        /// <summary>
        /// Reads and writes ergebnis.DefaultQuantil rather than a field of this class.
        /// </summary>
        public double DefaultQuantil
        {
            get => ergebnis.DefaultQuantil;
            set
            {
                if (value == ergebnis.DefaultQuantil)
                    return;
                ergebnis.DefaultQuantil = value;
                OnPropertyChanged(nameof(DefaultQuantil));
            }
        }

        public double Diskont
        {
            get => m_diskont;
            set
            {
                // double.Equals treats NaN as equal to NaN, unlike ==, so assigning NaN twice
                // notifies only once.
                if (value.Equals(m_diskont)) return;
                m_diskont = value;
                OnPropertyChanged(nameof(Diskont));
            }
        }

        public bool EintrittWkt
        {
            get => m_eintrittWkt;
            set
            {
                if (value == m_eintrittWkt) return;
                FlagChanging?.Invoke(this);
                m_eintrittWkt = value;
                FlagChanged?.Invoke(this);
            }
        }

        public double EKKS
        {
            get => m_eigenkapitalkostensatz;
            set
            {
                if (value.Equals(m_eigenkapitalkostensatz)) return;
                m_eigenkapitalkostensatz = value;
                OnPropertyChanged(nameof(EKKS));
            }
        }

        /// <summary>
        /// Label used by NewProjektName: "Perioden" while Zeitreihe is on, otherwise the Entity
        /// application setting.
        /// </summary>
        public String entity => !m_zeitreihe ? Properties.Settings.Default.Entity : "Perioden";

        public double globalkorr
        {
            get => m_globalkorr;
            set
            {
                if (value != m_globalkorr)
                {
                    m_globalkorr = value;
                    OnPropertyChanged(nameof(globalkorr));
                }
            }
        }

        /// <summary>
        /// Linear search comparing with ==; returns -1 when p is not in the list.
        /// </summary>
        public int IndexOf(Project p)
        {
            for (int i = 0; i <= m_projects.Count - 1; i++)
            {
                if (m_projects[i] == p)
                    return i;
            }
            return -1;
        }

        public bool NoSimulation
        {
            get => m_nosimulation;
            set
            {
                if (value == m_nosimulation) return;
                FlagChanging?.Invoke(this);
                m_nosimulation = value;
                FlagChanged?.Invoke(this);
            }
        }

        /// <summary>
        /// Moves the OnCurrencyChanged subscription from the old formats to the new one, so only
        /// the current formats forward changes. Currency and Percent read through m_formats and
        /// need it non-null.
        /// </summary>
        public NumberFormats NumberFormats
        {
            set
            {
                if (m_formats != null)
                    m_formats.PropertyChanged -= OnCurrencyChanged;

                m_formats = value;

                if (m_formats != null)
                    m_formats.PropertyChanged += OnCurrencyChanged;
            }
            get => m_formats;
        }

        [XmlIgnore]
        public currency Percent => m_formats.percent;

        public bool PlanExpert
        {
            get => m_planexpert;
            set
            {
                if (value == m_planexpert) return;
                FlagChanging?.Invoke(this);
                m_planexpert = value;
                FlagChanged?.Invoke(this);
            }
        }

        public double PlanGrenze
        {
            get => m_PlanGrenze;
            set
            {
                if (value == m_PlanGrenze) return;
                m_PlanGrenze = value;
                OnPropertyChanged(nameof(PlanGrenze));
            }
        }

        /// <summary>
        /// The getter returns a fresh array, so editing it does not change the package. The setter
        /// clears and refills the list, a null value leaves it empty, and neither raises
        /// PropertyChanged.
        /// </summary>
        public Project[] Projects
        {
            get => m_projects.ToArray();
            set
            {
                m_projects.Clear();
                if (value != null)
                {
                    m_projects.AddRange(value);
                }
            }
        }

        /// <summary>
        /// Index must be within 0..Count-1, or the List indexer throws ArgumentOutOfRangeException.
        /// </summary>
        public Project Projekt(int index)
        {
            return m_projects[index];
        }

        public double[] Quantile
        {
            get => ergebnis.Quantile;
            // Getter and setter go through ergebnis, like DefaultQuantil.
            set
            {
                // A null value is ignored, but the change is still announced.
                if (value != null)
                {
                    ergebnis.Quantile = value;
                }
                OnPropertyChanged(nameof(Quantile));
            }
        }

        public double RLZ
        {
            get => m_RLZ;
            set
            {
                if (value == m_RLZ) return;
                m_RLZ = value;
                OnPropertyChanged(nameof(RLZ));
            }
        }

        public double RMarktportfolio
        {
            get => m_RMarktportfolio;
            set
            {
                if (value == m_RMarktportfolio) return;
                m_RMarktportfolio = value;
                OnPropertyChanged(nameof(RMarktportfolio));
            }
        }


        public double SA
        {
            get => m_SA;
            set
            {
                if (value == m_SA) return;
                m_SA = value;
                OnPropertyChanged(nameof(SA));
            }
        }

        public double SAF1
        {
            get => m_SAF1;
            set
            {
                if (value == m_SAF1) return;
                m_SAF1 = value;
                OnPropertyChanged(nameof(SAF1));
            }
        }

        public double SAF2
        {
            get => m_SAF2;
            set
            {
                if (value == m_SAF2) return;
                m_SAF2 = value;
                OnPropertyChanged(nameof(SAF2));
            }
        }

        public double SAF3
        {
            get => m_SAF3;
            set
            {
                if (value == m_SAF3) return;
                m_SAF3 = value;
                OnPropertyChanged(nameof(SAF3));
            }
        }

        public bool SEQ
        {
            get => m_SEQ;
            set
            {
                if (value == m_SEQ) return;
                FlagChanging?.Invoke(this);
                m_SEQ = value;
                // The only flag setter that also raises PropertyChanged, between FlagChanging and
                // FlagChanged.
                OnPropertyChanged(nameof(SEQ));
                FlagChanged?.Invoke(this);
            }
        }

        public double steuersatz
        {
            get => m_Steuersatz;
            set
            {
                if (value != m_Steuersatz)
                {
                    m_Steuersatz = value;
                    OnPropertyChanged(nameof(steuersatz));
                }
            }
        }

        /// <summary>
        /// Losses are returned untaxed. For example, with steuersatz 0.3 a profit of 100 gives 70,
        /// while -50 stays -50 and 0 gives 0.
        /// </summary>
        public double GewinnNachSteuern(double GewinnVorSteuern)
        {
            if (GewinnVorSteuern < 0)
                return GewinnVorSteuern;

            return GewinnVorSteuern * (1 - steuersatz);
        }

        public double eigenkapital
        {
            get => m_eigenkapital;
            set
            {
                if (value != m_eigenkapital)
                {
                    m_eigenkapital = value;
                    OnPropertyChanged(nameof(eigenkapital));
                }
            }
        }

        public double bilanzsumme
        {
            get => m_bilanzsumme;
            set
            {
                if (value != m_bilanzsumme)
                {
                    m_bilanzsumme = value;
                    OnPropertyChanged(nameof(bilanzsumme));
                }
            }
        }

        public double CEShare
        {
            get => m_CEShare;
            set
            {
                if (value == m_CEShare) return;
                m_CEShare = value;
                OnPropertyChanged(nameof(CEShare));
            }
        }

        /// <summary>
        /// Derived on read and not serialized; it changes whenever bilanzsumme or CEShare does.
        /// </summary>
        [XmlIgnore]
        public double CE => bilanzsumme * CEShare;

        public bool UseDVar
        {
            get => m_UseDvar;
            set
            {
                if (value == m_UseDvar) return;
                m_UseDvar = value;
                OnPropertyChanged(nameof(UseDVar));
            }
        }

        public bool Zeitreihe
        {
            get => m_zeitreihe;
            set
            {
                if (value == m_zeitreihe) return;
                // Order: FlagChanging with the old value, then the write, then ZeitreiheChanged,
                // then FlagChanged. Switching also changes entity and thereby future names from
                // NewProjektName.
                FlagChanging?.Invoke(this);
                m_zeitreihe = value;
                ZeitreiheChanged?.Invoke(this);
                FlagChanged?.Invoke(this);
            }
        }

        /// <summary>
        /// Add a project
        /// </summary>
        /// <param name="prj"></param>
        public void AddProjekt(Project prj)
        {
            m_projects.Add(prj);
        }

        /// <summary>
        /// Returns 0, so the SAF3 term of SEquivalence is zero.
        /// </summary>
        public double EKBedarf()
        {
            return 0;
        }

        /// <summary>
        /// Counts up from 1 until the name is unused, comparing with exact string equality. For
        /// example, with "Perioden 1" and "Perioden 2" present, the result is "Perioden 3".
        /// </summary>
        public string NewProjektName()
        {
            string eName;
            int sNr = 1;
            do
            {
                eName = $"{entity} {sNr++}";
            }
            while (m_projects.Any(p => p.Name == eName));

            return eName;
        }

        /// <summary>
        /// The cast expects the sender to be a currency. Two notifications follow, for example name
        /// "percent" with property "digits" raises "percentdigits" and then "percent".
        /// </summary>
        protected void OnCurrencyChanged(object sender, PropertyChangedEventArgs args)
        {
            var currency = (currency)sender;

            OnPropertyChanged(currency.name + args.PropertyName);
            OnPropertyChanged(currency.name);
        }


        public event PropertyChangedEventHandler PropertyChanged;

        [NotifyPropertyChangedInvocator]
        protected virtual void OnPropertyChanged([CallerMemberName] string propertyName = null)
        {
            // Every property routed here marks the application's current document unsaved, even
            // while the package is only being constructed or deserialized.
            Evdavik.BasicApp.CurrentDocument.Instance.IsUnsaved = true;
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
        }

        public void RemoveProjekt(Project prj)
        {
            m_projects.Remove(prj);
        }

        /// <summary>
        /// Market portfolio return minus RLZ.
        /// </summary>
        private double risikopraemie()
        {
            return RMarktportfolio - RLZ;
        }

        /// <summary>
        /// For example, zahlung 1000, umsatz 500, SAF1 0.1, SA 50 and SAF2 0.02 give 900 - 50 - 10
        /// - 0 = 840. With the constructor defaults and SA 0, the result equals zahlung.
        /// </summary>
        public double SEquivalence(double zahlung, double umsatz)
        {
            return zahlung * (1 - SAF1) - SA - umsatz * SAF2 - EKBedarf() * risikopraemie() * SAF3;
        }

    }

}
