/*
 * Describes the scope a value belongs to along three axes: period, alternative and thread. A
 * negative value on an axis means "any/all". The Specific properties test each axis. Unspecific
 * and FullSpecific are both false when only some axes are set. The Validate checks are compiled
 * into call sites only in DEBUG builds, so release builds skip them entirely, including the
 * source() message delegate.
 */
using System;
using System.Diagnostics;

namespace Evdavik.Sim
{
    public class Competence
    {
        private int m_alternative;
        private int m_period;
        private int m_thread;

        public bool AlternativeSpecific { get { return this.m_alternative >= 0; } }
        public bool PeriodSpecific { get { return this.m_period >= 0; } }
        public bool ThreadSpecific { get { return this.m_thread >= 0; } }

        public bool Unspecific { get { return m_alternative < 0 && m_period < 0 && m_thread < 0; } }
        public bool FullSpecific { get { return m_alternative >= 0 && m_period >= 0 && m_thread >= 0; } }

        public int thread { get { return this.m_thread; } set { this.m_thread = value; } }
        public int period { get { return this.m_period; } set { this.m_period = value; } }
        public int alternative { get { return this.m_alternative; } set { this.m_alternative = value; } }

        public Competence()
        {
            m_period = -1;
            m_thread = -1;
            m_alternative = -1;
        }
        public Competence(int period, int alternative, int thread)
        {
            m_period = period;
            m_alternative = alternative;
            m_thread = thread;
        }
        /// <summary>
        /// Thread stays -1, so the result applies to any thread.
        /// </summary>
        public Competence(int period, int alternative) : this(period, alternative, -1) { }

        [Conditional("DEBUG")]
        public void Validate(int period, int alternative, int thread, Func<string> source)
        {
            if (PeriodSpecific && period != this.period) throw new InvalidOperationException("invalid period\r\n" + source());
            if (AlternativeSpecific && alternative != this.alternative) throw new InvalidOperationException("invalid alternative\r\n" + source());
            if (ThreadSpecific && thread != this.thread) throw new InvalidOperationException("invalid thread\r\n" + source());
        }

        [Conditional("DEBUG")]
        public void Validate(Competence comp, Func<string> source)
        {
            if(PeriodSpecific==comp.PeriodSpecific && PeriodSpecific && comp.period!=period) throw new InvalidOperationException("invalid period\r\n" + source());
            if (AlternativeSpecific == comp.AlternativeSpecific && AlternativeSpecific && comp.alternative != alternative) throw new InvalidOperationException("invalid alternativer\n" + source());
            if (ThreadSpecific == comp.ThreadSpecific && ThreadSpecific && comp.thread != thread) throw new InvalidOperationException("invalid threadr\n" + source());
        }

        /// <summary>
        /// One shared instance with all axes -1 is returned on every call. Because the setters are
        /// public, Clone it before changing a field.
        /// </summary>
        private static Competence m_Any = new Competence();
        public static Competence Any { get { return m_Any; } }

        public override string ToString()
        {
            return string.Format("Period={0}, Alt={1}, Thread={2}", m_period < 0 ? "all" : m_period.ToString(), m_alternative < 0 ? "all" : m_alternative.ToString(), m_thread < 0 ? "all" : m_thread.ToString());
        }

        public Competence Clone()
        {
            // The fields are three ints, so the copy is fully independent of the original.
            return (Competence)MemberwiseClone();
        }
    }
}
