/*
 * Declares a single parameterless Draw that returns a double.
 */
namespace Evdavik.Destiny 
{
	public interface IRandomRequest
	{
		double Draw();
	}
}
