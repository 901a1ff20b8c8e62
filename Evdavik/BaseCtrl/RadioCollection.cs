using System;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Forms;

namespace Evdavik.BaseCtrl
{
	/// <summary>
	/// Represente le comportement d'un ensemble de RadioButton
	/// </summary>

	public class RadioCollection<T>
	{
		public RadioCollection()
		{
			list = new Dictionary<T, RadioButton>();
			autocheck = true;
		}

		public RadioCollection(IEqualityComparer<T> comparer)
		{
			list = new Dictionary<T, RadioButton>(comparer);
			autocheck = true;
		}

		public RadioCollection(bool autocheck)
		{
			list = new Dictionary<T, RadioButton>();
			this.autocheck = autocheck;
		}

		public RadioCollection(IEqualityComparer<T> comparer,bool autocheck)
		{
			list = new Dictionary<T, RadioButton>(comparer);
			this.autocheck = autocheck;
		}
		/// <summary>
		/// When false, the group itself unchecks the other buttons and checks the clicked one.
		/// </summary>
		private bool autocheck;
		private Dictionary<T, RadioButton> list;

		/// <summary>
		/// Ajoute un radio-bouttons et lui associe un numéro
		/// </summary>
		/// <param name="r"></param>
		/// <param name="value"></param>
		public void add(RadioButton r, T value)
		{
			// Each value maps to one button. A repeated value throws ArgumentException before the
			// Click handler is attached.
			list.Add(value, r);
			r.Click += OnRadioClick;
		}

		public void Clear()
		{
			foreach (RadioButton b in list.Values) {
				// Handlers are detached first so removed buttons no longer raise clicked.
				b.Click -= OnRadioClick;
			}

			list.Clear();
		}

		/// <summary>
		/// Action effectuée lorsqu'on clique sur un radio-bouttons
		/// </summary>
		public void OnRadioClick(object sender, EventArgs e)
		{
			// Sender must be a RadioButton. Clicking an already checked button changes nothing,
			// but clicked still fires in both modes.
			if (!autocheck && !((RadioButton)sender).Checked) {
				foreach (KeyValuePair<T,RadioButton> p in list) {
					if (!object.ReferenceEquals(p.Value , sender)) {
						p.Value.Checked = false;
					}
				}
				((RadioButton)sender).Checked = true;
			}
			if (clicked != null) clicked();
		}

		public ICollection<RadioButton> Buttons {
			get { return list.Values; }
		}

		/// <summary>
		/// Le numéro du radio_bouttons actif ou 0 s'il n'y en a pas
		/// </summary>

		public T check {
			set {
				RadioButton b = null;
				// The null guard avoids a Dictionary null-key exception. Only the value's button
				// stays checked, so a null or unknown value unchecks every button.
				if (!object.ReferenceEquals(value, null)) {
						list.TryGetValue(value, out b);
				}
				foreach (KeyValuePair<T,RadioButton> p in list) {
					p.Value.Checked = object.ReferenceEquals(p.Value, b);
				}
			}
			get {
				// Returns the first checked button in dictionary order. With no button checked it
				// returns default(T), for example 0 for int, the same as a button bound to 0.
				foreach (KeyValuePair<T,RadioButton> p in list) {
					if (p.Value.Checked) {
						return p.Key;
					}
				}
				return default(T);
			}
		}

		public object Tag;
		public event clickedEventHandler clicked;
		public delegate void clickedEventHandler();
	}
}
