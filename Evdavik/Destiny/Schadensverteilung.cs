using System;
using System.Collections.Generic;
using System.CodeDom.Compiler;
using Evdavik.Sim;

namespace Evdavik.Destiny
{
	/// <summary>
	/// Basis der Schadensverteilungen: zieht als IDistribution und schreibt als IAllocator
	/// ihren Wert in den eigenen Platz (Index) des Polls.
	/// </summary>
	public abstract class Schadensverteilung : IDistribution, IAllocator, ISampleBufferProvider, IDumpable
	{
		public string name;
		protected Generator m_Generator;
		/// <summary>
		/// ein Buffer je Thread, @see CreateBuffer
		/// </summary>
		protected List<ISampler> m_sample;

		public Schadensverteilung()
		{
			m_Generator = Randomizer.GetDefaultGenerator();
			m_sample = new List<ISampler>();
			Index = -1;
		}

		/// <summary>
		/// -1, bis der Platz im Poll zugewiesen ist.
		/// </summary>
		public int Index { get; set; }

		public virtual bool MultipleSchaeden {
			get { return false; }
		}
		public virtual bool IsConst {
			get { return false; }
		}

		#region IDistribution Member
		public abstract double Draw();
		public abstract double Draw(double niveau);
		/// <summary>
		/// Zieht mit Zugriff auf die Werte des aktuellen Schritts.
		/// </summary>
		public virtual double Draw(IDispensation param)
		{
			return Draw();
		}
		public double DrawLocked()
		{
			lock (m_Generator)
				return Draw();
		}
		public Generator Generator
		{
			get { return m_Generator; }
			set { m_Generator = value; }
		}
		#endregion

		#region IAllocator Member
		public AllocationType AllocationType
		{
			get { return IsConst ? AllocationType.Drawing | AllocationType.Constant : AllocationType.Drawing; }
		}

		public AllocationSkill GetAllocationFunction(AllocationType type, IDispensation disp)
		{
			if ((type & AllocationType.Drawing) != AllocationType.Drawing)
				throw new InvalidOperationException("only drawing is supported");
			return new AllocationSkill(AllocationType.Drawing, new AllocationFunction(DrawSample));
		}

		public virtual void DrawSample(IDispensation sample)
		{
			sample[Index] = Draw();
		}
		#endregion

		#region ISampleBufferProvider Member
		public virtual ISampler CreateBuffer(IDispensationBufferCreator rp)
		{
			foreach (ISampler sa in m_sample)
				if (sa.Competence.thread == rp.thread)
					return sa;

			ISampler sample = new SimpleDrawingSampler(this, new Competence() { thread = rp.thread });
			m_sample.Add(sample);
			return sample;
		}
		public virtual bool IsSimple()
		{
			return true;
		}
		#endregion

		/// <summary>
		/// Schreibt einen Text für die Beschreibung des Modells in die übergebene TextStream
		/// </summary>
		public virtual void Dump(IndentedTextWriter writer)
		{
			writer.WriteLine(this.ToString());
		}

		/// <summary>
		/// Wahrscheinlichkeit, mit der die Verteilung einen Wert zieht.
		/// </summary>
		public virtual double DistributionPossibility()
		{
			return 1.0;
		}

		/// <summary>
		/// Mindestzahl der Stichproben je Ziehung.
		/// </summary>
		public virtual int MinimumSample()
		{
			return 1;
		}
	}
}
