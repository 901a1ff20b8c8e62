/*
 * Edits an IllustrateNormalPareto parameter. The constructor binds each input box and its unit
 * label to a named property through a FormattedBinder. SetParameter stores the parameter and sets
 * the radio buttons from its Absolute flag. Validating either deviation box checks the matching
 * radio, and the radio change handler writes that choice back to the parameter.
 */
using System;
using Evdavik.GlobalRes;
using teldarel.common;

namespace Evdavik.Distribution
{
    public partial class EditorParetoNormal : EditControl
    {
        public EditorParetoNormal ()
        {
            InitializeComponent ();
            // Runs after InitializeComponent so the labels exist before their texts are replaced.
            OnCultureChanged();

            m_binder = new teldarel.common.FormattedBinder(typeof(IllustrateNormalPareto));
            m_binder.AddBinding(
                hoehe, "ew",
                cur1, "currency");
            m_binder.AddBinding(
                StdAbwAbsolute, "DevAbsolute",
                cur2, "currency");
            m_binder.AddBinding(
                StdAbwRelative, "DevRelative",
                percent1, "percent");
            m_binder.AddBinding(
                QuantilBox, "grenze",
                percent2, "percent");
            // The exponent has no unit label, so both label and format key are null.
            m_binder.AddBinding(
                PotenzBox, "potenz",
                null, null);
        }
        protected override void OnCultureChanged()
        {
            LocalizedStrings loc = Localized.Strings;
            LHoehe.Text = loc["Szenario.Normal.EW"];
            LStreuung.Text = loc["Szenario.Normal.StdAbw"];
            LParetoFrom.Text = loc["Szenario.NormalPareto.Grenze"];
            LParetoApply.Text = loc["Szenario.NormalPareto.Apply"];
            LExponent.Text = loc["Szenario.NormalPareto.Exponent"];

        }
        public override void SetParameter(
            Illustration value,
            NumberFormatCluster nfc)
        {
            base.SetParameter(value, nfc);
            // For any other Illustration type the cast yields null, and the radios keep their
            // previous state.
            this.m_param = value as IllustrateNormalPareto;

            if (this.m_param != null) {
                this.RadioAbsolute.Checked = this.m_param.Absolute;
                this.RadioRelative.Checked = !this.m_param.Absolute;
            }

        }

        private IllustrateNormalPareto m_param;

        private void StdAbwRelative_ValueValidated(double newvalue)
        {
            // Entering a relative deviation marks it as the one in use.
            this.RadioRelative.Checked = true;
        }

        private void StdAbwAbsolute_ValueValidated(double newvalue)
        {
            this.RadioAbsolute.Checked = true;
        }

        /// <summary>
        /// Only this radio has a handler; both radios share one panel, so switching either one also
        /// flips this one, and the handler sees every switch.
        /// </summary>
        private void RadioRelative_CheckedChanged(object sender, EventArgs e)
        {
            if (m_param != null)
                m_param.Absolute = this.RadioAbsolute.Checked;
        }

    }
}
