/*
 * Common event value carrying the SystemState that the event reports.
 */
namespace Dortarix.QuareVex.General
{
	public interface ISystemStateEventValue : ICommonEventValue
	{
		SystemState SystemState { get; }
	}
}
