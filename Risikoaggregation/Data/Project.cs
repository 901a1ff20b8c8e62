/*
 * Models one project made of an income inventory and an expense inventory, re-raising their change
 * notifications as its own and marking the current document unsaved on each change. Simulate2
 * draws every payment distribution Settings.Default.loops times and can scale expenses by how far
 * the drawn income strays from the plan value. From these draws it derives profit, return, EBIT,
 * equity ratio, ROCE, a rating and loss probabilities, and returns them as a simulergebnisse.
 * EKBedarf reads from the stored Sim, so it yields NaN until a result is assigned. Titel and
 * ToString give a display name, which is year-based when the package is a time series.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.Linq;
using System.Xml.Serialization;
using Risikoaggregation;
using Risikoaggregation.Properties;
using Evdavik.BasicApp;
using Evdavik.Commands;
using Evdavik.Destiny;
using Evdavik.Distribution;


namespace Risikoaggregation.Data
{
    [XmlRoot("Project", Namespace = "", IsNullable = false)]
    public class Project : INotifyPropertyChanged
    {
        private string m_name;
        private Zahlungsinventar m_einnahmen;
        private Zahlungsinventar m_ausgaben;

        public Zahlungsinventar Ausgaben
        {
            [System.Diagnostics.DebuggerStepThrough]
            get
            {
                // Created on first read and subscribed at once, so inner changes surface as
                // "Ausgaben" even when the project never assigned an inventory.
                if (m_ausgaben == null)
                {
                    m_ausgaben = new Zahlungsinventar();
                    m_ausgaben.PropertyChanged += M_ausgaben_PropertyChanged;
                }
                return m_ausgaben;
            }
            set
            {
                // An inventar set by the XmlSerializer is subscribed like the lazily created one.
                m_ausgaben = value;
                m_ausgaben.PropertyChanged += M_ausgaben_PropertyChanged;
            }
        }

        /// <summary>
        /// Re-raises any change inside the expense inventory as a change of Ausgaben, which through
        /// OnPropertyChanged also marks the document unsaved.
        /// </summary>
        private void M_ausgaben_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            OnPropertyChanged("Ausgaben");
        }

        public Zahlungsinventar Einnahmen
        {
            [System.Diagnostics.DebuggerStepThrough]
            get
            {
                // Uses the same lazy creation as Ausgaben; the handler turns inner changes into an
                // "Einnahmen" notification.
                if (m_einnahmen == null)
                {
                    m_einnahmen = new Zahlungsinventar();
                    m_einnahmen.PropertyChanged += M_einnahmen_PropertyChanged;
                }
                return m_einnahmen;
            }
            set
            {
                m_einnahmen = value;
                m_einnahmen.PropertyChanged += M_einnahmen_PropertyChanged;
            }
        }

        private void M_einnahmen_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            OnPropertyChanged("Einnahmen");
        }


        /// <summary>
        /// Reads the equity need from the stored simulation at the default quantile, passing
        /// pp.UseDVar through to RAC; when no Sim is set it returns NaN instead of throwing.
        /// </summary>
        public double EKBedarf(ProjectPackage pp) => Sim?.RAC(ergebnis.DefaultQuantil, pp.UseDVar) ?? double.NaN;

        public string Name
        {
            get => m_name;
            set
            {
                // The comparison is ordinal, so a change only in letter case still counts as new;
                // assigning the same text, or null over null, raises nothing.
                if (string.Compare(m_name, value, StringComparison.Ordinal) != 0)
                {
                    m_name = value;
                    OnPropertyChanged("Name");
                }
            }
        }

        /// <summary>
        /// Simulationsergebnisse
        /// </summary>
        public simulergebnisse Sim
        {
            get
            {
                return m_sim;
            }
            set
            {
                // The comparison is by reference, so assigning the same result object again
                // neither notifies nor marks the document unsaved.
                if (m_sim != value)
                {
                    m_sim = value;
                    OnPropertyChanged("Sim");
                }
            }
        }
        protected simulergebnisse m_sim;

        public Project()
        {
        }


        /// <summary>
        /// Copies only the structure of the template: each income and expense becomes a fresh
        /// Zahlung built from its type id and name alone. A null template gives a project that has
        /// a name and nothing else.
        /// </summary>
        public Project(string name, Project template)
        {
            Name = name;
            if (template != null)
            {
                // Einnahmen übertragen
                foreach (Zahlung z in template.Einnahmen.Zahlungen)
                {
                    // Every type falls into the default case, so each template payment is added
                    // with its type and name.
                    switch ((ZahlungsTyp)z.Id)
                    {
                        default:
                            Einnahmen.Add(new Zahlung((ZahlungsTyp)z.Id, z.Name));
                            break;
                    }
                }
                // Ausgaben übertragen
                foreach (Zahlung z in template.Ausgaben.Zahlungen)
                {
                    switch ((ZahlungsTyp)z.Id)
                    {
                        default:
                            Ausgaben.Add(new Zahlung((ZahlungsTyp)z.Id, z.Name));
                            break;
                    }
                }
            }
        }

        /// <summary>
        /// Every property change, including those forwarded from the two inventories, sets the
        /// current document's unsaved flag before subscribers are told.
        /// </summary>
        protected void OnPropertyChanged(string name)
        {
            CurrentDocument.Instance.IsUnsaved = true;
            // when the PropertyChangedHandler is about to be called,
            // notify the whole world that this class' property has been changed
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(name));
        }

        #region Simulation, Berechnung

        /// <summary>
        /// Splits payments into operating and non-operating lists in one eager pass and applies
        /// func once per payment. In Simulate2 this means each distribution object is created once
        /// and then drawn from on every loop.
        /// </summary>
        private class ZahlungsSplitOpNonOp<T>
        {
            public readonly System.Collections.Generic.IEnumerable<T> Operativ;
            public readonly System.Collections.Generic.IEnumerable<T> NonOp;

            public ZahlungsSplitOpNonOp(
                    System.Collections.Generic.IEnumerable<Zahlung> zahlungen,
                    System.Func<Zahlung, T> func
                )
            {
                System.Collections.Generic.List<T> op = new System.Collections.Generic.List<T>();
                System.Collections.Generic.List<T> nonop = new System.Collections.Generic.List<T>();
                foreach (Zahlung z in zahlungen)
                {
                    if (z.Operativ)
                        op.Add(func(z));
                    else
                        nonop.Add(func(z));
                }
                Operativ = op;
                NonOp = nonop;
            }
        }

        /// <summary>
        /// Derives the equity ratio and return on capital employed, then maps them to a logistic
        /// rating between 0 and 0.265 that falls as either ratio rises. For example, EKQ 0.3 and
        /// ROCE 0.1 give an exponent of -0.41 + 2.226 + 1.12 = 2.936 and e^2.936 ≈ 18.84, so Rating
        /// ≈ 0.265 / 19.84 ≈ 0.0134.
        /// </summary>
        public readonly struct EKQ_ROCE
        {
            public readonly double EKQ;
            public readonly double ROCE;

            public EKQ_ROCE(double EBIT,
                double GewinnNachSteuer, double Eigenkapital,
                double Bilanzsumme, double CE)
            {
                // Equity ratio after adding this period's after-tax profit to equity; for example,
                // equity 300, profit 50 and balance total 1000 give 0.35.
                EKQ = (Eigenkapital + GewinnNachSteuer) / Bilanzsumme;
                ROCE = EBIT / CE;
            }

            public EKQ_ROCE(double ekq, double roce)
            {
                EKQ = ekq;
                ROCE = roce;
            }

            /// <summary>DIfferenzialrating EBIT/EK/CE: 1.3/8/15 + EKQ: 2/6/8 + ROCE: 2/6/8: rnd. 10/30/40</summary>
            public double Rating => 0.265 / (1 + Math.Exp(-0.41 + 7.42 * EKQ + 11.2 * ROCE));

        }
        ///<summary>Session-Simulation</summary>
        public static simulergebnisse Simulate2(
            Zahlungsinventar Einnahmen, // zuerst den Planwert holen!
            Zahlungsinventar Ausgaben,
            Bilanz bilanz,
            ProjectPackage pp)
        {
            // When NoSimulation is set, an empty simulergebnisse is returned. Otherwise each
            // payment is drawn loops times, and four arrays hold total and operating income and
            // expense per run; these arrays later serve as buffers for profit, EBIT and rating.
            if (!pp.NoSimulation)
            {
                int loops = Settings.Default.loops;
                double[] einAa = new double[loops];
                double[] ausAa = new double[loops];
                double[] einOp = new double[loops];
                double[] ausOp = new double[loops];

                // Read before the loops because each run's income deviation is measured against
                // it.
                double Planwert = Einnahmen.Planwert;
                var EA = new ZahlungsSplitOpNonOp<Evdavik.Destiny.IDistribution>(
                    Einnahmen.ZahlungenOhneSummen, (Zahlung z) => z.Distribution.CreateDistribution());

                // Wenn PW==0, dann keine variable EA zu berücksichtigen!
                // Analog, wenn keine variablen Ausgaben gegeben sind...?
                if (Planwert == 0 || Ausgaben.Zahlungen.All(x => x.Variabel == 0))
                {
                    // Used when the plan value is 0 or no expense has a variable share: expenses
                    // are then drawn independently of income, which also avoids dividing by a zero
                    // plan value.
                    var AA = new ZahlungsSplitOpNonOp<Evdavik.Destiny.IDistribution>(
                        Ausgaben.ZahlungenOhneSummen, (Zahlung z) => z.Distribution.CreateDistribution());

                    for (int i = 0; i < loops; i++)
                    {
                        einOp[i] = EA.Operativ.Sum(x => x.Draw());
                        einAa[i] = einOp[i] + EA.NonOp.Sum(x => x.Draw());

                        ausOp[i] = AA.Operativ.Sum(x => x.Draw());
                        ausAa[i] = ausOp[i] + AA.NonOp.Sum(x => x.Draw());
                    }
                }
                else
                {
                    // Each expense keeps its variable share next to its distribution, so its draw
                    // can follow the income deviation.
                    var AA = new ZahlungsSplitOpNonOp<Tuple<Evdavik.Destiny.IDistribution, double>>(
                        Ausgaben.ZahlungenOhneSummen,
                           (Zahlung z) => new Tuple<Evdavik.Destiny.IDistribution, double>(
                                              z.Distribution.CreateDistribution(),
                                              z.Variabel));

                    for (int i = 0; i < loops; i++)
                    {
                        einOp[i] = EA.Operativ.Sum(x => x.Draw());
                        einAa[i] = einOp[i] + EA.NonOp.Sum(x => x.Draw());

                        // Relative deviation of this run's total income from plan. For example,
                        // plan 100 and drawn income 110 give delta 0.1, and an expense with
                        // Variabel 0.5 is then scaled by 1 + 0.5 * 0.1 = 1.05.
                        double delta = einAa[i] / Planwert - 1;
                        ausOp[i] = AA.Operativ.Sum(x => x.Item1.Draw() * (1 + x.Item2 * delta));
                        ausAa[i] = ausOp[i] + AA.NonOp.Sum(x => x.Item1.Draw() * (1 + x.Item2 * delta));
                    }
                }

                // Die Ergebnisvektoren erzeugen/speichern
                simulergebnisse Sim = new simulergebnisse()
                {
                    Einnahmen = new ergebnis(einAa),
                    Ausgaben = new ergebnis(ausAa)
                };

                // One extra buffer feeds both distributions and is later reused for the before-tax
                // profit.
                var copy = new double[loops];
                Array.Copy(einAa, copy, loops); // Da Statistikdaten ggf. sortierte Vektoren sind, trotzdem Kopie
                Sim.VEinnahmen = new verteilung("einnahmen", copy, false);
                Array.Copy(ausAa, copy, loops);
                Sim.VAusgaben = new verteilung("ausgaben", copy, false);

                int verlustfälle = 0, bestandsgefährdendefälle = 0, steuerbastandsgefährdendefälle = 0;

                // A run that loses more than the whole equity counts as threatening the firm's
                // existence.
                double EKGrenze = -bilanz.Eigenkapital;
                double CE = bilanz.CE; // Capital Employed zu Quasi-Ratings

                // Die Puffer werden weiterverwendet
                double[] einAa_ausAa = copy;
                // These are aliases, not copies: from here Gewinn overwrites the total expenses,
                // EBIT the operating expenses and Rating the operating income.
                double[] Gewinn = ausAa;
                double[] EBIT = ausOp;
                double[] Rating = einOp;

                // Operativer Gewinn == EBIT
                // EBIT vor Steuern als Grundlage für die Quasirating
                for (int i = 0; i < loops; i++)
                {
                    // The order inside this loop matters, because each slot is read before it is
                    // overwritten. ausAa[i] feeds the before-tax profit before Gewinn[i] replaces
                    // it, and einAa[i] is replaced last, by the return.
                    einAa_ausAa[i] = einAa[i] - ausAa[i];
                    EBIT[i] = einOp[i] - ausOp[i];
                    Gewinn[i] = pp.GewinnNachSteuern(einAa_ausAa[i]);

                    // From here einAa holds the return, profit after tax over total income; a run
                    // with zero income yields infinity or NaN here.
                    einAa[i] = Gewinn[i] / einAa[i]; // Rendite
                    Rating[i] = new EKQ_ROCE(EBIT[i], Gewinn[i],
                        bilanz.Eigenkapital, bilanz.Bilanzsumme, CE).Rating;

                    // gemessen am Gewinn hier nach (!) Steuern
                    if (Gewinn[i] < 0)
                        verlustfälle++;

                    // gemessen an Eigenkapital, gemindert um saldierte Verluste
                    if (Gewinn[i] < EKGrenze) // Verlustgrenze liegt vor Bestandsgefährdung
                        bestandsgefährdendefälle++;
                    else
                        if (Rating[i] > bilanz.RatingGrenze)
                        steuerbastandsgefährdendefälle++;
                }

                // Probabilities are counts divided by runs. For example, 1000 runs with 50 below
                // the equity limit and 30 more above RatingGrenze give EKVerlustWkt 0.05 and
                // Bestandsgefährdung 0.08; the else branch counts each run at most once. With zero
                // loops these values become NaN.
                Sim.verlustwahrscheinlickeit =
                        (double)verlustfälle / loops;
                Sim.EKVerlustWkt = (double)bestandsgefährdendefälle / loops;
                Sim.Bestandsgefährdung = (double)(steuerbastandsgefährdendefälle + bestandsgefährdendefälle) / loops;

                Sim.GewinnVorSteuern = new ergebnis(einAa_ausAa);
                Sim.GewinnNachSteuern = new ergebnis(Gewinn);
                Sim.Rendite = new ergebnis(einAa); // zuvor Gewinn/umsatz
                // The equity ratio and ROCE are recomputed from the profit and EBIT vectors,
                // because the Rating buffer kept only the combined score.
                Sim.EKQ = new ergebnis(Gewinn.Select(gewinn => (bilanz.Eigenkapital + gewinn) / bilanz.Bilanzsumme).ToArray());
                Sim.EBIT = new ergebnis(EBIT);
                Sim.ROCE = new ergebnis(EBIT.Select(x => x / CE).ToArray());


                // The shared buffer is overwritten first with profit and then with return for the
                // two remaining distributions.
                Array.Copy(Gewinn, copy, loops);  // gemeinsamer Puffer, aber nicht doppelt
                Sim.VGewinn = new verteilung("gewinn", copy, false);
                Array.Copy(einAa, copy, loops);
                Sim.VRendite = new verteilung("rendite", copy, false);

                return Sim;
            }
            return new simulergebnisse();
        }
        #endregion

        /// <summary>
        /// Falls back to "(unbenannt)" when the name is null or empty.
        /// </summary>
        public string Titel()
        {
            return (!string.IsNullOrEmpty(m_name)) ? m_name : "(unbenannt)";
        }

        public string Titel(ProjectPackage pp)
        {
            // In a time-series package the title is the project's 1-based position, so index 2
            // gives "Jahr 3"; otherwise, or with no package, the name is used.
            return (pp != null && pp.Zeitreihe) ? $"Jahr {pp.IndexOf(this) + 1}" : Titel();
        }

        public override string ToString()
        {
            // Passes null, so the year form is never used here.
            return Titel(null);
        }

        public event PropertyChangedEventHandler PropertyChanged;

    }
}
