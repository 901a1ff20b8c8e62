using System;
using System.CodeDom.Compiler;
using Evdavik.Sim;

namespace Evdavik.Destiny
{
	/// <summary>
	/// Aggregate loss: a Poisson-distributed count of independent draws from one single-loss
	/// distribution.
	/// </summary>
	public class SchadensverteilungEintrittPoisson:Schadensverteilung
	{
		protected readonly IDistribution m_schaden;
		protected readonly PoissonRandom m_zufall;
		public SchadensverteilungEintrittPoisson(IDistribution schaden,double lambda)
		{
			m_schaden=schaden;
			// A lambda at or below 0 is rejected; any positive rate, also one below 1, is valid.
			if (lambda<=0.0)
				throw new ArgumentException("Poisson-Eintrittswahrscheinlichkeit <=0");
			m_zufall=new PoissonRandom(lambda);
		}
		/// <summary>
		/// Gets a value that specifies whether only a single damage
		/// or multiple damages are generated (AggregateDistribution)
		/// </summary>
		/// <value><c>true</c> when multiple damages, otherwise false.</value>
		public override bool MultipleSchaeden {
			get { return true; }
		}

		#region Schadensverteilung Member

		public override double Draw()
		{
			int anzahl;
			// The Poisson generator is shared across threads, so the count is drawn under its
			// lock. The single-loss draws are not locked here.
			lock (m_zufall)
				anzahl=m_zufall.Next();

			double sum=0;
			// With post-decrement, a count of 3 gives exactly three draws. A count of 0 returns 0.
			while (anzahl-->0)
				sum+=m_schaden.Draw();
			return sum;
		}

		public override double Draw(double niveau)
		{
			throw new NotImplementedException();
		}

		public override ISampler CreateBuffer(IDispensationBufferCreator rp)
		{
			// One MultiSampler per thread. An existing buffer for the calling thread is returned
			// instead of a new one.
			foreach (ISampler sa in m_sample)
				if (sa.Competence.thread==rp.thread)
					return sa;

			MultiSampler sampler=new MultiSampler(new Competence() { thread=rp.thread});
			m_sample.Add(sampler);
			return sampler;
		}
		/// <summary>
		/// Gets a value indicating whether [is simple].
		/// </summary>
		/// <value><c>true</c> if [is simple]; otherwise, <c>false</c>.</value>
		public override bool IsSimple()
		{
			return false;
		}

		public override void DrawSample(IDispensation param)
		{
			MultiSampler sampler=param.CurrentPoll.RandomSample[Index] as MultiSampler;

			int anzahl;
			lock (m_zufall)
				anzahl=m_zufall.Next();
			// Each step gets a new array of single losses, filled from the last slot down. A count
			// of 0 leaves an empty array.
			sampler.numbers=new double[anzahl];

			while (anzahl-->0)
				sampler.numbers[anzahl]=m_schaden.Draw();

		}

		#endregion
		/// <summary>
		/// Schreibt einen Text für die Beschreibung des Modells in die übergebene TextStream
		/// </summary>
		/// <param name="writer"></param>
		public override void Dump(IndentedTextWriter writer)
		{
			// Lambda is printed as a percentage, so 2.5 prints as 250%.
			writer.WriteLine("Poisson-Eintrittswahrscheinlichkeit {0:0.##%}",m_zufall.Lambda);
			writer.Indent++;
			writer.Indent--;
		}
		/// <summary>
		/// Returns the result of an ToString() call, helpful for debugging
		/// </summary>
		/// <returns>A <see cref="System.String"/> that represents this instance.</returns>
		public override string ToString()
		{
			return string.Format("{2}={0:0.##%} Poisson-Eintrittswahrscheinlichkeit von {1}",m_zufall.Lambda,m_schaden.ToString(), name);
		}
	}
}
