namespace Evdavik.Destiny
{
    /// <summary>
	/// Allocation-Function for IDispensation-classes: for parallel programming use
    /// </summary>
    public delegate void AllocationFunction(IDispensation sample);
}
