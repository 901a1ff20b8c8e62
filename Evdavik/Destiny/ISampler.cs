/*
 * Contract for a poll sampler: length, reset, property flags, competence.
 */
namespace Evdavik.Destiny 
{
	public interface ISampler
	{
		int Length {get;}
		void Reset();
		SampleProperties properties {get; set;}
		Sim.Competence Competence {get; }
	}
}
