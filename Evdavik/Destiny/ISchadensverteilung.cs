/*
 * Pairs a settable allocator with a distribution that is read and set separately.
 */
namespace Evdavik.Destiny 
{
	public interface ISchadensverteilung
	{
		IAllocator Verteilung {
			get;set;
		}
		IDistribution Distribution {get;}
		void SetDistribution(IDistribution dist);
	}
}
