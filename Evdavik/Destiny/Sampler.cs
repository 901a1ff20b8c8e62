using System;
using System.Linq;
using Evdavik.Sim;

namespace Evdavik.Destiny
{
	/// <summary>
	/// Buffer für eine Verteilung mit einem Wert je Schritt.
	/// </summary>
	public class SimpleDrawingSampler : IDrawingSampler
	{
		protected readonly IDistribution m_distribution;
		protected readonly Competence m_competence;

		public SimpleDrawingSampler(IDistribution distribution, Competence competence)
		{
			m_distribution = distribution;
			m_competence = competence;
		}

		public double number { get; set; }
		public SampleProperties properties { get; set; }
		public Competence Competence { get { return m_competence; } }
		public int Length { get { return 1; } }

		public void Reset()
		{
			number = 0;
		}

		public void Draw(IDispensation disp)
		{
			number = m_distribution.Draw();
		}
		public void DrawLocked(IDispensation disp)
		{
			number = m_distribution.DrawLocked();
		}
		/// <summary>
		/// Der gehaltene Wert ist die gleichverteilte Eingabe.
		/// </summary>
		public void ModifyInputUniform(IDispensation disp)
		{
			number = m_distribution.Draw(number);
		}
	}

	/// <summary>
	/// Buffer für mehrere Einzelschäden je Schritt; als Wert gilt ihre Summe.
	/// </summary>
	public class MultiSampler : IDoubleSampler
	{
		public double[] numbers;
		protected readonly Competence m_competence;

		public MultiSampler(Competence competence)
		{
			m_competence = competence;
			numbers = new double[0];
		}

		public double number
		{
			get { return numbers.Sum(); }
			set { numbers = new double[] { value }; }
		}
		public SampleProperties properties { get; set; }
		public Competence Competence { get { return m_competence; } }
		public int Length { get { return numbers.Length; } }

		public void Reset()
		{
			numbers = new double[0];
		}
	}

	/// <summary>
	/// Die Buffer aller Zufallszahlen in einer Periode.
	/// </summary>
	public class PeriodSample : IPoll
	{
		protected readonly ISampler[] m_samplers;

		public PeriodSample(ISampler[] samplers)
		{
			m_samplers = samplers;
		}

		public double this[int index]
		{
			get { return ((IDoubleSampler)m_samplers[index]).number; }
		}

		public ISampler[] RandomSample
		{
			get { return m_samplers; }
		}
	}
}
