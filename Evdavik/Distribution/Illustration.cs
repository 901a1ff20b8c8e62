using System.ComponentModel;
using teldarel.common;

namespace Evdavik.Distribution
{
    /// <summary>
    /// Basis aller Verteilungsillustrationen: die Parameter einer Verteilung, wie der Anwender sie
    /// eingibt. Name ist der Schlüssel der Fabrik, unter dem der Cabinet sie wiederfindet.
    /// </summary>
    public abstract class Illustration : INotifyPropertyChanged
    {
        private string m_Name;

        public event PropertyChangedEventHandler PropertyChanged;

        public string Name
        {
            get { return m_Name; }
            set { m_Name = value; }
        }

        protected void OnPropertyChanged(string name)
        {
            if (PropertyChanged != null)
                PropertyChanged(this, new PropertyChangedEventArgs(name));
        }

        public abstract string Description(currency currency);

        public abstract string HtmlFormula();

        public abstract double Erwartungswert();

        public abstract bool IsEmpty();

        /// <summary>
        /// Fehlermeldungen zeilenweise, leer wenn gültig.
        /// </summary>
        public virtual string Validate()
        {
            return "";
        }
    }
}
