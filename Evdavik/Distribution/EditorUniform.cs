/*
 * Edits an IllustrateUniform: a value in hoehe with an Absolute or Relative spread, or an interval
 * from Min to Max. A FormattedBinder ties each box to a property and a unit label. The radio
 * buttons have AutoCheck off, so clicks and validated values set the mode through SetAbsolute and
 * SetInterval. CheckedChanged handlers then write the mode into m_param.
 */
using System;
using System.Windows.Forms;
using Evdavik.BaseCtrl;
using Evdavik.GlobalRes;
using teldarel.common;

namespace Evdavik.Distribution
{
    public partial class EditorUniform : EditControl
    {
        private IllustrateUniform m_param = null;

        public EditorUniform()
        {
            InitializeComponent();
            // Runs right after InitializeComponent so the localized texts replace the designer's
            // fixed ones.
            OnCultureChanged();

            m_binder = new FormattedBinder(typeof(IllustrateUniform));
            m_binder.AddBinding(hoehe, "hoehe", cur2, "currency");
            m_binder.AddBinding(Absolute, "AbsStdAbw",  cur1, "currency");
            m_binder.AddBinding(Relative, "RelStdAbw",  percent1, "percent");
            m_binder.AddBinding(Min, "Min",             cur3, "currency");
            m_binder.AddBinding(Max, "Max",             cur4, "currency");
        }

        protected override void OnCultureChanged()
        {
            Evdavik.GlobalRes.LocalizedStrings ls = Localized.Strings;
            RadioMiddle.Text    = ls["Szenario.Equal.Middle"];
            RadioInterval.Text  = ls["Szenario.Equal.Interval"];
            Label6.Text         = ls["Szenario.Equal.to"];
        }

        public override void SetParameter(Illustration value, NumberFormatCluster nfc)
        {
            base.SetParameter(value, nfc);	// default implementation

            // A different Illustration type leaves m_param null, and the CheckedChanged handlers
            // then write nothing.
            m_param = value as IllustrateUniform;
            if (m_param != null)
            {
                SetAbsolute = m_param.absolute;
                SetInterval = m_param.interval;
            }
        }

        /// <summary>
        /// The setter checks one button of the pair and unchecks the other, since AutoCheck is off
        /// and nothing else keeps them exclusive.
        /// </summary>
        protected bool SetAbsolute
        {
            get { return m_param.absolute; }
            set
            {
                RadioAbsolute.Checked = value;
                RadioRelative.Checked = !value;
            }
        }

        protected bool SetInterval
        {
            get { return m_param.interval; }
            set
            {
                RadioInterval.Checked = value;
                RadioMiddle.Checked = !value;
            }
        }

        private void hoehe_ValueValidated(double newvalue)
        {
            SetInterval = false;
        }

        /// <summary>
        /// Editing either bound means the interval mode is meant.
        /// </summary>
        private void Min_ValueValidated(double newvalue)
        {
            SetInterval = true;
        }

        private void Max_ValueValidated(double newvalue)
        {
            SetInterval = true;
        }

        private void RadioInterval_CheckedChanged(object sender, EventArgs e)
        {
            if(m_param!=null)
                m_param.interval = RadioInterval.Checked;
        }

        /// <summary>
        /// RadioAbsolute has no CheckedChanged handler of its own, so this one stores the flag.
        /// SetAbsolute = true sets RadioAbsolute first and then unchecks RadioRelative, so when
        /// this handler fires RadioAbsolute already reads true and absolute = true is stored.
        /// </summary>
        private void RadioRelative_CheckedChanged(object sender, EventArgs e)
        {
            if(m_param!=null)
                m_param.absolute = RadioAbsolute.Checked;
        }

        /// <summary>
        /// Typing a spread picks its kind and leaves interval mode.
        /// </summary>
        private void Absolute_ValueValidated(double newvalue)
        {
            SetAbsolute = true;
            SetInterval = false;
        }

        private void Relative_ValueValidated(double newvalue)
        {
            SetAbsolute = false;
            SetInterval = false;
        }

        private void RadioRelative_Click(object sender, EventArgs e)
        {
            SetInterval = false;
            SetAbsolute = false;
        }

        private void RadioInterval_Click(object sender, EventArgs e)
        {
            SetInterval = true;
        }

        private void RadioAbsolute_Click(object sender, EventArgs e)
        {
            SetAbsolute = true;
            SetInterval = false;
        }

        private void RadioMiddle_Click(object sender, EventArgs e)
        {
            SetInterval = false;
        }
    }
}
