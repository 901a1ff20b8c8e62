/*
 * Ties several allocators to one shared occurrence. Each draw asks the occurrence whether it
 * happens. On a hit, every allocator's drawing function runs on the dispensation. On a miss, this
 * instance's sampler and every allocator's sampler in the current poll are reset instead. Buffer
 * creation goes to the supplied provider.
 */
namespace Evdavik.Destiny
{
using System;
	public class SimultanerEintritt:IAllocator, ISampleBufferProvider
	{
		protected Occurence eintritt;
		protected ISampleBufferProvider bufferprovider;
		protected IAllocator[] schaeden;
		
		public SimultanerEintritt(Occurence eintritt,ISampleBufferProvider bufferprovider, IAllocator[] schaeden)
		{
			this.eintritt=eintritt;
			this.schaeden=schaeden;
			Index=-1;
			this.bufferprovider=bufferprovider;
		}
		
		public ISampler CreateBuffer(IDispensationBufferCreator rp)
		{
			return bufferprovider.CreateBuffer(rp);
		}
			
		/// <summary>
		/// Gets a value indicating whether [is simple].
		/// </summary>
		/// <value><c>true</c> if [is simple]; otherwise, <c>false</c>.</value>
		public bool IsSimple()
		{
			return true;
		}

		public void DrawSample(IDispensation param)
		{
			// Each call consumes one occurrence decision; on a hit the allocators draw in array
			// order.
			if (eintritt.GenerateOccurence())
			{
				for (int i=0; i<schaeden.Length; i++)
					schaeden[i].GetAllocationFunction(AllocationType.Drawing,param).allocation(param);
			}
			else
			{
				// Because a miss resets samplers rather than drawing them, Index and each
				// allocator's Index must point at valid slots in the current poll.
				param.CurrentPoll.RandomSample[Index].Reset();

				for (int d=0; d<schaeden.Length; d++)
					param.CurrentPoll.RandomSample[schaeden[d].Index].Reset();

			}
		}

		#region IAllocator Member

		AllocationSkill IAllocator.GetAllocationFunction(AllocationType type,IDispensation disp)
		{
			// Only the two low bits are compared: Drawing (1) passes, Modifying (2) and
			// DrawOrModify (3) throw, and Constant|Drawing (5) still passes.
			if ((type & AllocationType.DrawOrModify) != AllocationType.Drawing)
				throw new InvalidOperationException("only drawing is supported");
			return new AllocationSkill(AllocationType.Drawing,new AllocationFunction(DrawSample));
		}

		public AllocationType AllocationType
		{
			get {
				return AllocationType.Drawing;
			}
		}

		public int Index
		{
			get ; set;
		}
		#endregion
	}
}
