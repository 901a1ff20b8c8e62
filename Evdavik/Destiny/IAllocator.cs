/*
 * Contract for allocators: allocation kind, allocation function lookup, dispensation slot index.
 */
using System;

namespace Evdavik.Destiny 
{
	public interface IAllocator
	{
		AllocationType AllocationType {get;}
		AllocationSkill GetAllocationFunction(AllocationType type,IDispensation disp);
		int Index {get;set;}
	}
}
