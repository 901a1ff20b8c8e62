/*
 * Zahlung models one payment line with an id, name, comment, operative flag, link, occurrence
 * probability, variable share and a distribution held in a Cabinet. Each setter returns early on
 * an unchanged value and otherwise raises PropertyChanged. The Cabinet is created on first read,
 * and its own PropertyChanged events are forwarded as changes of Distribution. Planwert reads the
 * planning value from the Cabinet's picked illustration.
 */
using System;
using System.ComponentModel;
using System.Xml;
using System.Xml.Serialization;
using Risikoaggregation.Annotations;
using Evdavik.Distribution;
using teldarel.common;

namespace Risikoaggregation.Data
{
	public class Zahlung : INotifyPropertyChanged
	{
		public Zahlung()
		{
			// Default probability 1.0, so a new line counts as certain.
			EintrittWkt = 1.0f;

		}

		public Zahlung(ZahlungsTyp id, string name): this()
		{
			Name = name;
			Id = (int) id;
		}

		/// <summary>
		/// MemberwiseClone is shallow: the clone shares the same Cabinet and starts with the same
		/// PropertyChanged subscribers.
		/// </summary>
		public Zahlung Clone()
		{
			return (Zahlung) MemberwiseClone();
		}


		private int _id;
	    private string _name;
	    private string _comment;
	    private bool _operativ = true;
	    private string _link;
	    private float _eintrittWkt;
	    private Cabinet m_distribution;
	    private float _variabel;

		public int Id
		{
			get => _id;
            set
			{
				if (value == _id) return;
				_id = value;
				OnPropertyChanged(nameof(Id));
				// IsSumme is derived from Id, so it is announced as well.
				OnPropertyChanged(nameof(IsSumme));
            }
		}

		

        /// <summary>
        /// Id -1 marks a sum line, which Zahlungsinventar leaves out of its totals.
        /// </summary>
        public bool IsSumme => Id == -1;

        public string Name
		{
			get => _name;
            set
			{
				if (value == _name) return;
				_name = value;
				OnPropertyChanged(nameof(Name));
            }
		}

		[XmlIgnore]
		public bool Uptodate { get; set; }

	    [UsedImplicitly]
		public Cabinet Distribution
		{
			// Created through the setter so that the forwarding handler is attached.
			get => m_distribution ?? (Distribution = new Cabinet());
            set
            {
                if (value == m_distribution) return;
                m_distribution = value;
                // Edits of the Cabinet in place are announced as a change of Distribution.
                if (value != null) value.PropertyChanged += (s, e) => OnPropertyChanged(nameof(Distribution));
            }
        }

		public double Planwert
		{
			get
			{
				// A triangular illustration yields its mode (Mod); any other illustration yields
				// its expected value.
				Illustration illu = Distribution.PickedIllustration;

				if (illu is IllustrateDreieck dreieck)
					return dreieck.Mod;
				else
					return illu.Erwartungswert();
			}
		}

		/// <summary>
		/// Stored as the XML attribute "eintritt".
		/// </summary>
		[XmlAttribute("eintritt")]
		public float EintrittWkt
		{
			get => _eintrittWkt;
            set
			{
				if (value.Equals(_eintrittWkt)) return;
				_eintrittWkt = value;
				OnPropertyChanged(nameof(EintrittWkt));
            }
		}

        public string Comment
		{
			get => _comment;
            set
			{
				if (value == _comment) return;
				_comment = value;
				OnPropertyChanged(nameof(Comment));
            }
		}

        public bool Operativ
		{
			get => _operativ;
            set
			{
				if (value == _operativ) return;
				_operativ = value;
				OnPropertyChanged(nameof(Operativ));
            }
		}

        public string Link
		{
			get => _link;
            set
			{
				if (value == _link) return;
				_link = value;
				OnPropertyChanged(nameof(Link));
            }
		}

	    public string Verteilung
	    {
	        get => Distribution.Picked;
            set
	        {
	            // Switches the picked distribution inside the Cabinet and announces both
	            // Verteilung and Distribution.
	            if (value == Distribution.Picked) return;
	            Distribution.Picked = value;
	            OnPropertyChanged(nameof(Verteilung));
	            OnPropertyChanged(nameof(Distribution));
	        }
	    }

	    public float Variabel
		{
			get => _variabel;
            set
			{
				if (_variabel == value)
					return;
				_variabel = value;
				OnPropertyChanged(nameof(Variabel));
            }
		}

		/// <summary>
		/// Clears Uptodate, which is XmlIgnore and therefore never restored from a file.
		/// </summary>
		protected void OnMinMaxChanged()
		{
			Uptodate = false;
		}

	    public event PropertyChangedEventHandler PropertyChanged;

	    [NotifyPropertyChangedInvocator]
	    protected virtual void OnPropertyChanged([System.Runtime.CompilerServices.CallerMemberName] string propertyName = null)
	    {
	        PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
	    }
    }
}
