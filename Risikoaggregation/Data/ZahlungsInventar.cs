/*
 * Zahlungsinventar keeps an ordered list of Zahlung in a BindingList. It exposes the list to XML
 * as repeated Zahlung elements and to UI binding through AsBindingList. Every ListChanged or
 * AddingNew event is reported as a PropertyChanged of Zahlungen. Planwert and PlanwertOperativ sum
 * line values, skipping sum lines and binomial lines below the PlanungGrenze setting.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Xml.Serialization;
using Risikoaggregation.Properties;

namespace Risikoaggregation.Data
{
    public class Zahlungsinventar : INotifyPropertyChanged
    {
        public event PropertyChangedEventHandler PropertyChanged;
        /// <summary>
        /// Readonly, so a list obtained from AsBindingList stays the live list.
        /// </summary>
        protected readonly BindingList<Zahlung> m_zahlungen;

        public int Count => m_zahlungen.Count;

        [XmlIgnore]
        public object this[int index]
        {
            get => m_zahlungen[index];
            set => m_zahlungen[index] = (Zahlung)value;
        }

        [XmlElement("Zahlung")]
        public Zahlung[] Zahlungen
        {
            // Returns a copy for serialization, and the setter replaces the contents.
            get => m_zahlungen.ToArray();
            set
            {
                m_zahlungen.Clear();
                if (value != null)
                {
                    AddRange(value);
                }
            }
        }

        public IEnumerable<Zahlung> ZahlungenOhneSummen => m_zahlungen.Where(z => !z.IsSumme);

        public Zahlungsinventar()
        {
            m_zahlungen = new BindingList<Zahlung>();
            m_zahlungen.AddingNew += M_zahlungen_AddingNew;
            m_zahlungen.ListChanged += M_zahlungen_ListChanged;
        }

        /// <summary>
        /// BindingList also reports ItemChanged when a contained Zahlung raises PropertyChanged, so
        /// edits inside a line surface here as a Zahlungen change.
        /// </summary>
        private void M_zahlungen_ListChanged(object sender, ListChangedEventArgs e)
        {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(nameof(Zahlungen)));
        }

        private void M_zahlungen_AddingNew(object sender, AddingNewEventArgs e)
        {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(nameof(Zahlungen)));
        }

        public void Add(Zahlungsinventar z)
        {
            AddRange(z.Zahlungen);
        }

        public void Add(Zahlung z)
        {
            m_zahlungen.Add(z);
        }

        public void AddRange(IEnumerable<Zahlung> zahlungen)
        {
            foreach (Zahlung z in zahlungen)
            {
                m_zahlungen.Add(z);
            }
        }

        public void Clear()
        {
            m_zahlungen.Clear();
        }

        protected Zahlung FindZahlung(string name)
        {
            // Culture-aware name comparison; returns the first match, or null if none.
            return m_zahlungen.FirstOrDefault(x => StringComparer.CurrentCulture.Compare(x.Name, name) == 0);
        }

        public void InsertAt(int index)
        {
            // Inserts a blank line with EintrittWkt 1.0.
            m_zahlungen.Insert(index, new Zahlung());
        }

        /// <summary>
        /// For example, with PlanungGrenze 0.5, a binomial line at 0.4 is excluded and one at 0.5
        /// is included. The threshold comes from application settings, not from
        /// ProjectPackage.PlanGrenze.
        /// </summary>
        private bool UseZahlung(Zahlung z)
        {
            if (z.IsSumme)
                return false;

            var illu = z.Distribution.PickedIllustration as IBinomial;

            return illu == null || illu.EintrittsWkt >= Settings.Default.PlanungGrenze;
        }

        public double Planwert => Zahlungen.Where(UseZahlung).Sum(z => z.Planwert);

        public double PlanwertOperativ => Zahlungen.Where(UseZahlung).Where(z => z.Operativ).Sum(z => z.Planwert);

        public void RemoveAt(int index)
        {
            m_zahlungen.RemoveAt(index);
        }

        /// <summary>
        /// Two indexer writes, each raising its own ListChanged.
        /// </summary>
        public void SwapLines(int index1, int index2)
        {
            var h = m_zahlungen[index1];
            m_zahlungen[index1] = m_zahlungen[index2];
            m_zahlungen[index2] = h;
        }

        public BindingList<Zahlung> AsBindingList()
        {
            return m_zahlungen;
        }
    }
}
