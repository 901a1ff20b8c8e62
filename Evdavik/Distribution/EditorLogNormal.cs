/*
 * Edits a normal-distribution illustration: an expected value and a standard deviation given
 * either in currency or as a percentage, each box bound by property name with its unit label.
 * Entering a deviation checks its radio, and the radio change writes the chosen form to the
 * parameter's Absolute flag.
 */
using System;
using System.Windows.Forms;
using teldarel.common;
using Evdavik.GlobalRes;

namespace Evdavik.Distribution
{
    public partial class EditorLogNormal : EditControl
    {
        IllustrateNormal m_param;

        public EditorLogNormal()
        {
            InitializeComponent();
            OnCultureChanged();

            m_binder = new FormattedBinder(typeof(IllustrateNormal));
            m_binder.AddBinding(hoehe, "ew", cur1, "currency");
            m_binder.AddBinding(StdAbwAbsolute, "DevAbsolute", cur2, "currency");
            m_binder.AddBinding(StdAbwRelative, "DevRelative", percent1, "percent");
        }

        protected override void OnCultureChanged()
        {
            var loc = Localized.Strings;
            LHoehe.Text = loc["Szenario.Normal.EW"];
            LStreuung.Text = loc["Szenario.Normal.StdAbw"];
        }

        public override void SetParameter(Illustration value, NumberFormatCluster nfc)
        {
            base.SetParameter(value, nfc);
            // A value that is not IllustrateNormal leaves m_param null, so the radios keep their
            // state and no flag is written.
            m_param = value as IllustrateNormal;
            if (m_param != null)
            {
                RadioAbsolute.Checked = m_param.Absolute;
                RadioRelative.Checked = !m_param.Absolute;
            }
        }

        private void StdAbwRelative_ValueValidated(double newvalue)
        {
            RadioRelative.Checked = true;
        }

        private void StdAbwAbsolute_ValueValidated(double newvalue)
        {
            RadioAbsolute.Checked = true;
        }

        /// <summary>
        /// Only this radio is wired, but both share a container, so checking either one toggles
        /// this one and the flag follows.
        /// </summary>
        private void RadioRelative_CheckedChanged(object sender, EventArgs e)
        {
            if (m_param != null)
                m_param.Absolute = RadioAbsolute.Checked;
        }
    }
}
