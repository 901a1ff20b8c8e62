using System;

namespace Evdavik.Destiny 
{
	/// <summary>
	/// erzeugt Buffer für Stichproben
	/// </summary>
	public interface ISampleBufferProvider
	{
		/// <summary>
		/// The implementations shown return one sampler per thread or delegate to another provider.
		/// </summary>
		ISampler CreateBuffer(IDispensationBufferCreator rp);
		bool IsSimple();
	}
}
