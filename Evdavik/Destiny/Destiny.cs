/*
 * Registers named random-number dispensers, each an ordered chain of allocator generations with a
 * drawing schedule, and turns them into allocation functions to run per simulation loop and per
 * period. Registration gives consecutive indexes that stay in step with a case-insensitive name
 * map, sorts dispensers into per-loop and per-period lists, and must come before Start. Start
 * builds one list of per-loop functions and, for each period, a list of per-period functions;
 * PerPeriodDistinct ranges must cover the periods from 0 upward without gaps. DestinyLife runs
 * those lists under a shared lock, and DestinyLifeSaving also keeps a NaN-filled file block of
 * doubles that Save overwrites value by value. CreateDispensation and CreatePoll separately turn
 * each dispenser's buffer provider into samplers for periods from -NegPeriods upward.
 */
using System;
using System.Collections.Generic;
using System.Text;
using Evdavik.Matrix;
using System.Diagnostics;
using System.CodeDom.Compiler;
using System.IO;
using System.Linq;

namespace Evdavik.Destiny
{
	/// <summary>
	/// Holds the registry of dispensers and, after Start, the allocation functions to call each
	/// loop and each period; subclasses decide how StartLoop and StartPeriod run them.
	/// </summary>
	public abstract class Destiny : IDumpable
	{
		/// <summary>
		/// Set by Start(int,int); once true, RegisterA refuses new dispensers.
		/// </summary>
		protected bool m_started;
		protected int m_MaxPeriods;
		protected long m_MaxLoops;
		protected object m_syncRoot;

		/// <summary>
		/// Each dispenser's Index equals its position in this list; m_names maps names to these
		/// positions.
		/// </summary>
		protected List<Dispenser> m_rn;
		protected Dictionary<string, int> m_names;
		/// <summary>
		/// Subsets of m_rn filled at registration according to drawing type; a dispenser with no
		/// allocator goes into neither list.
		/// </summary>
		protected List<Dispenser> m_perLoop;
		protected List<Dispenser> m_perPeriod;

		protected List<AllocationFunction> m_perLoopSample;
		/// <summary>
		/// Holds one list per period, 0 to m_MaxPeriods-1, and is built by Start.
		/// </summary>
		protected List<AllocationFunction>[] m_perPeriodSample;

		public readonly DispenserGroups Groups;

		private int m_NegPeriods;

		public Destiny()
		{
			this.m_rn = new List<Dispenser>();
			this.m_names = new Dictionary<string, int>(StringComparer.InvariantCultureIgnoreCase);
			this.m_perLoop = new List<Dispenser>();
			this.m_perPeriod = new List<Dispenser>();
			this.m_started = false;
			this.m_syncRoot = new object();
			this.Groups = new DispenserGroups();
		}

		/// <summary>
		/// Returns the index registered for name, compared ignoring case, or -1 when it is absent;
		/// the asserts check that m_rn and m_names still agree.
		/// </summary>
		public int Find(string name)
		{
			Debug.Assert(m_rn.Count == m_names.Count);
			int ret;
			if (m_names.TryGetValue(name, out ret))
			{
				Debug.Assert(m_rn[ret].Index == ret);
				Debug.Assert(string.Compare(m_rn[ret].name, name, true) == 0);
				return ret;
			}
			else
				return -1;
		}

		/// <summary>
		/// Same lookup as Find, but throws ArgumentException instead of returning -1.
		/// </summary>
		public int FindSafe(string name)
		{
			Debug.Assert(m_rn.Count == m_names.Count);
			int ret;
			if (m_names.TryGetValue(name, out ret))
			{
				Debug.Assert(m_rn[ret].Index == ret);
				Debug.Assert(string.Compare(m_rn[ret].name, name, true) == 0);
				return ret;
			}
			else
				throw new ArgumentException(string.Format("Destiny: Element {0} not found", name));
		}

		public string FindByIndex(int index)
		{
			return m_rn[index].name;
		}

		public int RegisterA(IAllocator schaden, Drawing drawing, string name)
		{
			return RegisterA(schaden, drawing, AllocationType.Drawing, name);
		}
		
		/// <summary>
		/// Returns the new dispenser's index, which equals its position in m_rn, or the existing
		/// index of an allocator that is already held; it must run before Start.
		/// </summary>
		public int RegisterA(IAllocator schaden, Drawing drawing, AllocationType sampling, string name)
		{
			// Names are compared ignoring case (see m_names), so a name that differs only in case
			// is also rejected. A nameless registration is named by its index, e.g. "#3".
			if (string.IsNullOrEmpty(name)) name = "#" + m_rn.Count;
			if (!string.IsNullOrEmpty(name))
				if (Find(name) >= 0)
					throw new InvalidOperationException(string.Format("Randomnumber-Name {0} already in use", name));

			if (m_started) throw new InvalidOperationException("cannot add verteilung after start");

			// A non-distinct allocator object that an existing dispenser already holds is not
			// registered twice: its existing index is returned and no dispenser is added. The name
			// check above runs first, so a duplicate name still throws.
			if (drawing.type != DrawingType.PerPeriodDistinct && schaden != null)
			{
				int i = 0; Dispenser dis;
				while (i < m_rn.Count)
				{
					dis = m_rn[i];
					foreach (var g in dis.GenerationProvider)
					{
						if (g == schaden) // Einmaliger Schaden steckt auch in anderen RNs
                        {
							Debug.Assert(i == schaden.Index);
							return (schaden.Index);
                        }
					}
					i++;
				}
			}

			// Setting Index also stamps the index onto the allocator, which is how the loop above
			// can later find it.
			Dispenser _new = new Dispenser(name, schaden, sampling, drawing)
			{
				Index = m_rn.Count
			}; // trick um Index TYPE-SAFE zu initialisieren

			m_rn.Add(_new);
			m_names.Add(_new.name, _new.Index);

			// A Manual drawing with an allocator, or a dispenser without one, lands in neither
			// list, so Start never draws it.
			if (schaden != null)
			{
				if (drawing.type == DrawingType.PerLoop)
					m_perLoop.Add(_new);

				if (drawing.type == DrawingType.PerPeriod || drawing.type == DrawingType.PerPeriodDistinct)
					m_perPeriod.Add(_new);
			}
			return _new.Index;
		}
		public int RegisterA(IAllocator schaden, Drawing drawing, AllocationType sampling)
		{
			return RegisterA(schaden, drawing, sampling, string.Empty);
		}
		public int RegisterA(IAllocator schaden)
		{
			return RegisterA(schaden, new Drawing(DrawingType.PerPeriod), AllocationType.Drawing, string.Empty);
		}
		/// <summary>
		/// A distribution that is not already an allocator is wrapped in a GenericAllocator. The
		/// defaults are a PerPeriod drawing, Drawing sampling and a name derived from the index.
		/// </summary>
		public int RegisterD(IDistribution schaden, Drawing drawing, string name)
		{
			if (schaden is IAllocator) return RegisterA(schaden as IAllocator, drawing, AllocationType.Drawing, name);
			else return RegisterA(new GenericAllocator(schaden), drawing, AllocationType.Drawing, name);
		}
		public int RegisterD(IDistribution schaden, Drawing drawing, AllocationType sampling, string name)
		{
			if (schaden is IAllocator) return RegisterA(schaden as IAllocator, drawing, sampling, name);
			else return RegisterA(new GenericAllocator(schaden), drawing, sampling, name);
		}
		public int RegisterD(IDistribution schaden, Drawing drawing, AllocationType sampling)
		{
			if (schaden is IAllocator) return RegisterA(schaden as IAllocator, drawing, sampling, string.Empty);
			else return RegisterA(new GenericAllocator(schaden), drawing, sampling, string.Empty);
		}
		public int RegisterD(IDistribution schaden)
		{
			if (schaden is IAllocator) return RegisterA(schaden as IAllocator, new Drawing(DrawingType.PerPeriod), AllocationType.Drawing, string.Empty);
			else return RegisterA(new GenericAllocator(schaden), new Drawing(DrawingType.PerPeriod), AllocationType.Drawing, string.Empty);
		}
		/// <summary>
		/// Rejects any name already present ignoring case, including d's own current name. The
		/// index is looked up by d's current name, so d must be registered in this instance; the
		/// map entry is moved before the dispenser itself is renamed.
		/// </summary>
		public void RenameDispenser(Dispenser d, string newname)
		{
			if (!string.IsNullOrEmpty(newname))
				if (Find(newname) >= 0)
					throw new InvalidOperationException(string.Format("Randomnumber-Name {0} already in use", newname));

			int index = m_names[d.name];
			m_names.Remove(d.name);
			m_names[newname] = index;
			d.Rename(newname);
		}
		public void RenameDispenser(int index, string newname)
		{
			RenameDispenser(GetDispenser(index), newname);
		}

		public int NegPeriods { get { return m_NegPeriods; } }
		public int MaxPeriods { get { return m_MaxPeriods; } }
		/// <summary>
		/// Keeps the largest period seen; for example, registering 3 and then 1 leaves NegPeriods
		/// at 3.
		/// </summary>
		public void RegisterNegPeriod(int period)
		{
			m_NegPeriods = Math.Max(period, m_NegPeriods);
		}
		public int RowLength { get { return m_rn.Count; } }

		/// <summary>
		/// Builds one poll per period from -NegPeriods to PosPeriods-1 and stores them in an offset
		/// array whose first slot is -NegPeriods. The null placeholders are added first so the
		/// indexer can assign each period. With NegPeriods 2 and PosPeriods 3 this makes five
		/// polls, for periods -2 to 2; disp.Period is left at PosPeriods afterwards.
		/// </summary>
		public void CreateDispensation(IDispensationBuffer param, IDispensationBufferCreator disp, int PosPeriods)
		{
			param.NegPeriods = NegPeriods;
			param.PeriodicPolls = IndexOffsetArray<IPoll>.Create(-NegPeriods);
			for (int i = -NegPeriods; i < PosPeriods; i++)
				param.PeriodicPolls.Add(null);

			for (disp.Period = -NegPeriods; disp.Period < PosPeriods; disp.Period++)
			{
				param.PeriodicPolls[disp.Period] = CreatePoll(disp);
			}
		}
		/// <summary>
		/// Asks each dispenser's buffer provider for a sampler in index order, so samplers[i]
		/// belongs to dispenser i; a dispenser that still has no buffer makes it throw.
		/// </summary>
		public IPoll CreatePoll(IDispensationBufferCreator disp)
		{
			ISampler[] samplers = new ISampler[m_rn.Count];
			for (int i = 0; i < m_rn.Count; i++)
			{
				if (m_rn[i].buffer == null) throw new InvalidOperationException(string.Format("Error in buffer of {0}", m_rn[i].name));
				samplers[i] = m_rn[i].buffer.CreateBuffer(disp);
			}
			return new PeriodSample(samplers);
		}
		public void SetBuffer(int index, ISampleBufferProvider buffer)
		{
			if (buffer == null) throw new ArgumentNullException("RandomNumberProvider.buffer");
			m_rn[index].buffer = buffer;
		}
		public ISampleBufferProvider GetBuffer(int index)
		{
			return m_rn[index].buffer;
		}
		/// <summary>
		/// This accessor and GetFirstGeneration both need at least one generation; with none, Last
		/// and [0] throw.
		/// </summary>
		public IAllocator GetLastGenerationProvider(int index)
		{
			return m_rn[index].GenerationProvider.Last();
		}
		public SampleGeneration GetFirstGeneration(int index)
		{
			return m_rn[index].generations[0];
		}
		public Dispenser GetDispenser(int index)
		{
			return m_rn[index];
		}
		public IEnumerable<Dispenser> GetDispenser()
		{
			return m_rn;
		}
		/// <summary>
		/// A dispenser with no entry in Groups matches only when group is null; any other dispenser
		/// matches when its group equals group exactly.
		/// </summary>
		public IEnumerable<Dispenser> GetDispenser(string group)
		{
			return m_rn.Where(x =>
			{
				DispenserItem di;
				return Groups.items.TryGetValue(x.name, out di) ? di.group == group : group == null;
			});
		}

		/// <summary>
		/// Builds text through an IndentedTextWriter over a StringWriter and returns what was
		/// written; DestinyLifeSaving writes this as the file header.
		/// </summary>
		protected static string SerializeInfo
		{
			get {
				StringWriter wri = new StringWriter();
				IndentedTextWriter txwri = new IndentedTextWriter(wri);
				txwri.Close();
				wri.Close();
				return wri.GetStringBuilder().ToString();
			}
		}
		/// <summary>
		/// Records the bounds, closes registration and builds the sample lists; it must be called
		/// before StartLoop or StartPeriod.
		/// </summary>
		public virtual void Start(int MaxLoops, int MaxPeriods)
		{
			m_MaxLoops = MaxLoops;
			m_MaxPeriods = MaxPeriods;
			m_started = true;
			Start();
		}
		/// <summary>
		/// Every allocation function is requested with a null dispensation.
		/// </summary>
		protected void Start()
		{
			this.m_perLoopSample = new List<AllocationFunction>();
			this.m_perPeriodSample = new List<AllocationFunction>[m_MaxPeriods];

			IDispensation start = null;

			for (int i = 0; i < m_MaxPeriods; i++)
				m_perPeriodSample[i] = new List<AllocationFunction>();

			foreach (Dispenser g in m_perLoop)
			{
				m_perLoopSample.AddRange(g.GetDrawSample(start));
			}
			foreach (Dispenser daten in m_perPeriod)
			{
				// A dispenser can hold both chained PerPeriod generations and PerPeriodDistinct
				// ones; the chain is added to every period, and each distinct range only to its
				// own periods.
				if (daten.generations.Any(x => x.drawing.type == DrawingType.PerPeriod))
				{
					var periodsample = daten.GetDrawSample(start);
					for (int i = 0; i < m_MaxPeriods; i++)
					{
						m_perPeriodSample[i].AddRange(periodsample);
					}
				}
				if (daten.generations.Any(x => x.drawing.type == DrawingType.PerPeriodDistinct))
				{
					// Distinct ranges are inclusive, must start at period 0 and must follow each
					// other without gaps; curr is the period the next range has to start at. With
					// MaxPeriods 8 and ranges 0-4 and 5-9, curr goes 0, 5, 10 and periods 5 to 7
					// get the second range; with only 0-4, curr stays at 5 and the check after the
					// loop throws.
					int curr = 0;
					foreach (SampleGeneration sg in daten.generations.Where(x => x.drawing.type == DrawingType.PerPeriodDistinct))
					{
						if (sg.drawing.fromperiod != curr) throw new InvalidOperationException(string.Format("Per Period intervals not in consecutive order {0}", daten.ToString()));
						curr = sg.drawing.toperiod + 1;

						var s = daten.GetDrawSample(sg.drawing.fromperiod, sg.drawing.toperiod, start);
						// Periods past m_MaxPeriods-1 are clipped, so a range that reaches beyond
						// the run does not index outside the array.
						for (int i = sg.drawing.fromperiod; i <= Math.Min(m_MaxPeriods - 1, sg.drawing.toperiod); i++)
							m_perPeriodSample[i].Add(s);
					}
					if (curr < m_MaxPeriods) throw new InvalidOperationException(string.Format("Per Period intervals not complete for all periods {0}", daten.ToString()));
				}
			}
		}
		public abstract void StartLoop(RandomParameter param);
		public abstract void StartPeriod(RandomParameter param);
		public virtual void Stop()
		{
		}
		/// <summary>
		/// Counts the doubles in the saved block; the long casts keep a product such as 1000
		/// dispensers × 100 periods × 100000 loops = 10^10 from overflowing int.
		/// </summary>
		protected long TotalValues { get { return (long)RowLength * (long)m_MaxPeriods * m_MaxLoops; } }
		/// <summary>
		/// Writes one line per dispenser showing which schedule list holds it, then its generations
		/// indented; providers that implement IDumpable write themselves.
		/// </summary>
		public virtual void Dump(IndentedTextWriter writer)
		{
			for (int i = 0; i < m_rn.Count; i++)
			{
				writer.WriteLine("#{0}: {1}; Ziehung: {2}", m_rn[i].Index, m_rn[i].name, m_perLoop.Contains(m_rn[i]) ? "per Loop" : ( m_perPeriod.Contains(m_rn[i]) ? "per Period" : "#ERROR" ));
				writer.Indent++;
				foreach (SampleGeneration sg in m_rn[i].generations)
				{
					if (sg.drawing.type == DrawingType.PerPeriodDistinct)
					{
						writer.Write("From Period {0} to Period {1}: ", sg.drawing.fromperiod, sg.drawing.toperiod);
					}
					if (sg.provider is IDumpable)
						(sg.provider as IDumpable).Dump(writer);
					else
						writer.WriteLine(sg.provider.GetType().Name + ": " + sg.provider.ToString());
				}
				writer.Indent--;
			}
		}

		[DebuggerDisplay("Drawing {type}")]
		public class Drawing
		{
			public readonly DrawingType type;

			public int fromperiod;
			public int toperiod;

			public Drawing(DrawingType type)
			{
				this.type = type;
			}

			public static readonly Drawing Manual = new Drawing(DrawingType.Manual);
		}

		[DebuggerDisplay("SampleGeneration {provider} {samplingtype} {drawing.type}")]
		public sealed class SampleGeneration
		{
			public readonly IAllocator provider;
			public AllocationType samplingtype;
			public readonly Drawing drawing;

			internal SampleGeneration(IAllocator provider, AllocationType samplingtype, Drawing drawing)
			{
				if (provider == null) throw new ArgumentNullException("SP.Provider");
				if (drawing == null) throw new ArgumentNullException("SP.Drawing");

				this.provider = provider;
				this.samplingtype = samplingtype;
				this.drawing = drawing;
			}
		}

		public enum DrawingType
		{
			Manual,
			PerPeriod,
			PerLoop,
			PerPeriodDistinct
		}
		
		/// <summary>
		/// A named random number made of an ordered list of generations. All generations share one
		/// drawing type, except that PerPeriod generations may be followed directly by
		/// PerPeriodDistinct ones.
		/// </summary>
		public sealed class Dispenser
		{
			/// <summary>
			/// Taken from the allocator when it implements ISampleBufferProvider; otherwise it must
			/// be set through Destiny.SetBuffer before CreatePoll.
			/// </summary>
			public ISampleBufferProvider buffer { get; internal set; }
			internal readonly List<SampleGeneration> generations;
			public string name { get; private set; }

			#region construct
			public Dispenser(string name, IAllocator schaden, AllocationType sampling, Drawing drawing)
			{
				if (string.IsNullOrEmpty(name))
					throw new InvalidOperationException("missing dispenser name");

				this.name = name;
				generations = new List<SampleGeneration>();
				if (schaden != null)
					generations.Add(new SampleGeneration(schaden, sampling, drawing));

				if (schaden is ISampleBufferProvider)
					buffer = schaden as ISampleBufferProvider;
			}
			#endregion

			#region modify
			public void AddSchaden(IAllocator schaden, AllocationType sampling, Drawing drawing)
			{
				if (schaden == null) throw new ArgumentNullException("Dispenser.AddSchaden");
				InsertGeneration(generations.Count, new SampleGeneration(schaden, sampling, drawing));
			}
			public void InsertSchaden(int index, IAllocator schaden, AllocationType sampling, Drawing drawing)
			{
				if (schaden == null) throw new ArgumentNullException("Dispenser.AddSchaden");
				if (drawing.type != DrawingType.PerPeriod && drawing.type != DrawingType.PerLoop)
					throw new InvalidOperationException("InsertSchaden not perPeriod or perLoop");

				InsertGeneration(index, new SampleGeneration(schaden, sampling, drawing));
			}
			/// <summary>
			/// An allocator without an index takes the dispenser's index if the dispenser has one;
			/// an allocator that already has an index must match it.
			/// </summary>
			private void InsertGeneration(int index, SampleGeneration sg)
			{
				if (sg.provider.Index < 0) { if (m_index >= 0) sg.provider.Index = m_index; }
				else { if (sg.provider.Index != m_index) throw new InvalidOperationException("RandomNumber.AddSchaden with different Index"); }

				// A distinct range starting after period 0 must begin right after the last
				// distinct range already held; if no distinct range is held, Last throws.
				if (generations.Any() && sg.drawing.type == DrawingType.PerPeriodDistinct && sg.drawing.fromperiod > 0)
				{
					if (sg.drawing.fromperiod != generations.Last(x => x.drawing.type == DrawingType.PerPeriodDistinct).drawing.toperiod + 1)
						throw new InvalidProgramException("DrawingType.PerPeriodDistint not in consecutive order"); // signal error
				}
				
				// The type check below runs after this insert, so a generation that fails the
				// check stays in the list.
				generations.Insert(index, sg);

				// Mixed types pass only when every generation is PerPeriod or PerPeriodDistinct
				// and the last PerPeriod sits directly before the first PerPeriodDistinct; for
				// example [P, P, D] passes and [P, D, P] throws.
				if (!generations.All(x => x.drawing.type == sg.drawing.type))
				{ // Type-mixing injection exception
					// overlap only allowed for last injection of perPeriod
					if (generations.All(x => x.drawing.type == DrawingType.PerPeriod || x.drawing.type == DrawingType.PerPeriodDistinct))
					{
						SampleGeneration period = generations.Last(x => x.drawing.type == DrawingType.PerPeriod);
						SampleGeneration ppd = generations.First(x => x.drawing.type == DrawingType.PerPeriodDistinct);

						if (generations.IndexOf(period) + 1 == generations.IndexOf(ppd)) return;
					}

					throw new InvalidProgramException("not all sampleproviders have same drawing type");
				}
			}
			public void ClearGenerations()
			{
				generations.Clear();
			}
			#endregion

			#region provider
			public IEnumerable<IAllocator> GenerationProvider
			{
				get {
					foreach (SampleGeneration sg in generations)
						yield return sg.provider;
				}
			}
			public IEnumerable<Drawing> Drawings
			{
				get {
					foreach (SampleGeneration sg in generations)
						yield return sg.drawing;
				}
			}
			/// <summary>
			/// Clears the Input flags and turns OutputUniform and OutputNormal into the matching
			/// Input flags while leaving all other bits as they are; SamplingInputToOutput does the
			/// reverse.
			/// </summary>
			public static AllocationType SamplingOutputToInput(AllocationType output)
			{
				AllocationType new_input = (output & ~AllocationType.Input); // delete all input values
				
				if ((output & AllocationType.OutputUniform) != 0) new_input |= AllocationType.InputUniform;
				if ((output & AllocationType.OutputNormal) != 0) new_input |= AllocationType.InputNormal;

				return new_input;
			}
			public static AllocationType SamplingInputToOutput(AllocationType input)
			{
				AllocationType new_output = (input & ~AllocationType.Output); // delete all output values

				if ((input & AllocationType.InputUniform) != 0) new_output |= AllocationType.OutputUniform;
				if ((input & AllocationType.InputNormal) != 0) new_output |= AllocationType.OutputNormal;

				return new_output;
			}
			/// <summary>
			/// Keeps only the generations that returned a function, so a generation returning no
			/// allocation adds nothing.
			/// </summary>
			public IEnumerable<AllocationFunction> GetDrawSample(IDispensation disp)
			{
				return GetSkill(disp).Where(x => x.allocation != null).Select(x => x.allocation);
			}
			/// <summary>
			/// Chains the non-distinct generations: the first is asked to draw and each later one
			/// to modify, taking as input what the previous one reported it outputs. Each is also
			/// asked for the outputs the next provider takes as input. For [A, B], A gets Drawing
			/// plus B's inputs turned into outputs, and B gets Modifying plus A's reported outputs
			/// turned into inputs, with no output flags because it is last.
			/// </summary>
			public IEnumerable<AllocationSkill> GetSkill(IDispensation disp)
			{
				List<AllocationSkill> skills = new List<AllocationSkill>();
				// PerPeriodDistinct generations are drawn only by their own range (see Start), not in this chain.
				List<SampleGeneration> generations = this.generations.Where(x => x.drawing.type != DrawingType.PerPeriodDistinct).ToList();

				AllocationType incnextflags = AllocationType.Drawing;
				for (int i = 0; i < generations.Count; i++)
				{
					AllocationType outputflags = (i + 1 < generations.Count) ? SamplingInputToOutput(generations[i + 1].provider.AllocationType & AllocationType.Input) : 0;

					AllocationSkill schaden_allocation = generations[i].provider.GetAllocationFunction(incnextflags | outputflags, disp);
					skills.Add(schaden_allocation);
					incnextflags = AllocationType.Modifying | (SamplingOutputToInput(schaden_allocation.skill) & AllocationType.Input);
				}
				return skills;
			}
			#endregion
			/// <summary>
			/// Finds the distinct generation with exactly this range and asks it to draw on its
			/// own, not chained with the others; an unknown range throws.
			/// </summary>
			public AllocationFunction GetDrawSample(int fromperiod, int toperiod, IDispensation disp)
			{
				SampleGeneration sampleholder = generations.Where(x => x.drawing.type == DrawingType.PerPeriodDistinct && x.drawing.fromperiod == fromperiod && x.drawing.toperiod == toperiod).FirstOrDefault();

				if (sampleholder != null)
					return sampleholder.provider.GetAllocationFunction(AllocationType.Drawing, disp).allocation;
				else
					throw new InvalidProgramException("invalid range");
			}

			#region Index
			private int m_index = -1;
			/// <summary>
			/// Setting Index also pushes the value onto every generation's allocator.
			/// </summary>
			public int Index { get { return m_index; } set { m_index = value; foreach (SampleGeneration g in generations) g.provider.Index = Index; } }
			#endregion

			internal void Rename(string newname)
			{
				this.name = newname;
			}

			public override string ToString()
			{
				StringBuilder datenS = new StringBuilder();
				datenS.AppendFormat("RandomNumber: {0}; ", name);
				foreach (SampleGeneration sp in generations)
				{
					if (sp.drawing.type == DrawingType.PerPeriodDistinct)
						datenS.AppendFormat("\r\n\tFrom Period {0} To Period {1}:", sp.drawing.fromperiod, sp.drawing.toperiod);
					datenS.AppendFormat("{0}=>{1}, ", sp.provider.ToString(), sp.samplingtype.ToString());
				}
				datenS.AppendLine();
				return datenS.ToString();
			}

			public string ShortContent()
			{
				return string.Join(";", generations.Select(x => x.provider.ToString()).ToArray());
			}

			/// <summary>
			/// True when every allocator has all Constant bits set, and also when there are no
			/// generations.
			/// </summary>
			public bool IsConst
			{
				get {
					return generations.All(x => (x.provider.AllocationType & AllocationType.Constant) == AllocationType.Constant);
				}
			}
		}
	}

	/// <summary>
	/// Runs the sample lists built by Start; both calls lock on m_syncRoot, so concurrent callers
	/// run one list at a time.
	/// </summary>
	public class DestinyLife : Destiny
	{
		public override void StartLoop(RandomParameter param)
		{
			lock (m_syncRoot)
			{
				for (int i = 0; i < m_perLoopSample.Count; i++) m_perLoopSample[i](param);
			}
		}
		public override void StartPeriod(RandomParameter param)
		{
			lock (m_syncRoot)
			{
				// param.period indexes the array directly, so it must lie between 0 and
				// MaxPeriods-1; negative periods have no list here.
				List<AllocationFunction> psample = m_perPeriodSample[param.period];
				for (int i = 0; i < psample.Count; i++) psample[i](param);
			}
		}

		public override string ToString()
		{
			StringBuilder datenS = new StringBuilder();

			datenS.AppendLine("Per Loop:");
			for (int i = 0; i < m_perLoop.Count; i++)
				datenS.AppendLine("   " + m_perLoop[i].ToString());

			datenS.AppendLine("Per Period:");
			for (int i = 0; i < m_perPeriod.Count; i++)
				datenS.AppendLine("   " + m_perPeriod[i].ToString());

			return datenS.ToString();
		}
	}
	/// <summary>
	/// Also records values in a binary file: a header, one marker byte, then TotalValues doubles
	/// ordered by loop, then period, then dispenser index.
	/// </summary>
	public class DestinyLifeSaving : DestinyLife
	{
		private System.IO.Stream m_stream;
		private System.IO.BinaryWriter m_writer;

		private long m_dataOffset;

		private string m_filename;

		public DestinyLifeSaving(string filename)
		{
			m_filename = filename;
			m_dataOffset = 0;
		}

		public override void Start(int MaxLoops, int MaxPeriods)
		{
			base.Start(MaxLoops, MaxPeriods);
			// FileMode.Create replaces any existing file with this name.
			m_stream = new System.IO.FileStream(m_filename, System.IO.FileMode.Create, System.IO.FileAccess.Write);
			m_writer = new System.IO.BinaryWriter(m_stream);

			// BinaryWriter writes the string with a length prefix.
			m_writer.Write(Destiny.SerializeInfo);

			m_writer.Write((byte)26);

			// The data block starts after the header and the marker byte; every slot is filled
			// with NaN first, so a value that was never saved reads back as NaN.
			m_dataOffset = m_stream.Position;
			for (long i = 0, s = TotalValues; i < s; i++)
			{
				m_writer.Write(double.NaN);
			}
		}

		/// <summary>
		/// Closes the file, after which Save can no longer write to it.
		/// </summary>
		public override void Stop()
		{
			m_stream.Close();
		}

		/// <summary>
		/// Seeks to slot ((loop × MaxPeriods + period) × RowLength + randomindex) × 8 bytes past
		/// the start of the data and overwrites it. With MaxPeriods 3 and RowLength 4, loop 1,
		/// period 2, index 1 gives (5 × 4 + 1) × 8 = 168. The lock on the stream keeps each seek
		/// together with its write.
		/// </summary>
		public void Save(int loop, int period, int randomindex, double value)
		{
			lock (m_stream)
			{
				m_stream.Seek(m_dataOffset + (((long)loop * m_MaxPeriods + period) * this.RowLength + randomindex) * sizeof(double), System.IO.SeekOrigin.Begin);
				m_writer.Write(value);
			}
		}
	}
}
