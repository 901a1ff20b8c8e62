/*
 * A per-thread view of one simulation step. PeriodicPolls holds one poll per period, and period
 * selects the current one. The indexers read a value through the poll's indexer. They write by
 * casting RandomSample[Index] to IDoubleSampler and setting number. PeriodicPolls must be assigned
 * before any poll or indexer is used.
 */
using System;
using System.Collections.Generic;

namespace Evdavik.Destiny
{
	/// <summary>
	/// Zustand eines Threads im Simulationsschritt: die Polls je Periode und die aktuelle Periode.
	/// </summary>
	public class RandomParameter : IDispensation, IDispensationBuffer, IDispensationBufferCreator
	{
		/// <summary>
		/// die aktuelle Periode, auch als Period
		/// </summary>
		public int period;
		private readonly int m_thread;

		public RandomParameter(int thread)
		{
			m_thread = thread;
		}

		public int Period
		{
			get { return period; }
			set { period = value; }
		}
		public int thread { get { return m_thread; } }
		public int NegPeriods { get; set; }
		/// <summary>
		/// This is the count of polls not taken as negative periods. For example, 10 polls with
		/// NegPeriods 3 give 7.
		/// </summary>
		public int PosPeriods { get { return PeriodicPolls.Count - NegPeriods; } }
		public IList<IPoll> PeriodicPolls { get; set; }

		public IPoll Poll(int period)
		{
			return PeriodicPolls[period];
		}
		public IPoll CurrentPoll
		{
			get { return PeriodicPolls[period]; }
		}

		public double this[int Index]
		{
			get { return CurrentPoll[Index]; }
			set { ((IDoubleSampler)CurrentPoll.RandomSample[Index]).number = value; }
		}
		public double this[int period, int Index]
		{
			get { return Poll(period)[Index]; }
			set { ((IDoubleSampler)Poll(period).RandomSample[Index]).number = value; }
		}
	}
}
