/*
 * Enumerates three kinds of argument-error message as plain named constants.
 */
namespace Evdavik.Destiny
{
	public enum ExceptionMessages
	{
		ArgumentOutOfRangeGreaterEqual,
		ArgumentRangeLessEqual,
		ArgumentNull
	}
}
