/*
 * Computes a product allocation: its drawing function writes the product of two other allocators'
 * dispensation slots into its own slot. That slot stays -1 until it is set through
 * IAllocator.Index.
 */
using System;

namespace Evdavik.Destiny.Distributions {
	
/// <summary>
/// Multipliziert die Stichproben zweier Allokationen.
/// </summary>
	public class MultiplikativeAllocation:IAllocator
	{
		protected readonly int m_dist1;
		protected readonly int m_dist2;

		public MultiplikativeAllocation(IAllocator d1,IAllocator d2)
		{
			// Source slots are copied here, so both allocators need their Index assigned before
			// construction.
			m_dist1=d1.Index;
			m_dist2=d2.Index;
			m_index=-1;
		}

		void DrawSample(IDispensation rp)
		{
			rp[m_index]=rp[m_dist1]*rp[m_dist2];
		}

		#region IAllocator Member
		AllocationType IAllocator.AllocationType {
			get {
				return AllocationType.Drawing;
			}
		}
		
		AllocationSkill IAllocator.GetAllocationFunction(AllocationType type, IDispensation disp)
		{
			// Only the Drawing bit is tested: DrawOrModify (3) passes, Modifying (2) alone throws.
			if ((type & AllocationType.Drawing)!=AllocationType.Drawing)
				throw new InvalidOperationException("this function only supports drawing");

			return new AllocationSkill(AllocationType.Drawing,new AllocationFunction(DrawSample));
		}

		private int m_index;
		int IAllocator.Index
		{
			get { return m_index; }
			set { m_index = value; }
		}
		#endregion
	}
}
