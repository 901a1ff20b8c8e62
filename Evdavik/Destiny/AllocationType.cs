using System;

namespace Evdavik.Destiny
{
	/// <summary>
	/// Flags that may be combined. Input and Output are masks, so test them with &amp; rather than
	/// ==.
	/// </summary>
	[Flags]
	public enum AllocationType
	{
		/// <summary>
		/// draws new sample during simulation
		/// </summary>
		Drawing=1,
		/// <summary>
		/// modifies input data, i.e. to enforce upper limits by rescaling the sample 
		/// </summary>
		Modifying=2,
		/// <summary>
		/// Drawing|Modifying (1|2). Also used as a mask to pick the kind out of a combined value.
		/// </summary>
		DrawOrModify=3,
		/// <summary>
		/// allocation doesn't change, is constant in terms of all simulations
		/// </summary>
		Constant=0x0004,
		/// <summary>
		/// generates more than one sample per simulation. 
		/// This sample is either used as
		/// 1) seed numbers for secondary distributions
		/// 2) multiple occurences
		/// </summary>
		MultipleNumbers=0x0008,
		/// <summary>
		/// This distribution uses a Uniform-Number as input
		/// </summary>
		InputUniform=0x0100,

		/// <summary>
		/// This distribution uses a standard normal sample as input
		/// </summary>
		InputNormal=0x0200,
		/// <summary>
		/// Any Input (Bit-Mask)
		/// </summary>
		Input=InputUniform+InputNormal,
		/// <summary>
		/// This Distribution returns a number in the unit-interval (0,1)
		/// </summary>
		OutputUniform=0x0400,
		/// <summary>
		/// This Distribution returns a standard normal distributed Sample
		/// </summary>
		OutputNormal=0x0800,
		/// <summary>
		/// Any Output (Bit-Mask)
		/// </summary>
		Output=OutputUniform+OutputNormal,
		DrawLocked=0x1000,
		DirectSampling=0x2000
	}
}
