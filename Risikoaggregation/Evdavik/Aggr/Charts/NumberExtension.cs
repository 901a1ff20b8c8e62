/*
 * Counts a double or float as a number only when it is neither NaN nor infinite.
 */
namespace Evdavik.Aggr.Charts
{
	public static class NumberExtension
	{
		public static bool IsNumber(this double a)
		{
			return !double.IsNaN(a) && !double.IsInfinity(a);
		}

		public static bool IsNumber(this float a)
		{
			return !float.IsNaN(a) && !float.IsInfinity(a);
		}
	}
}
