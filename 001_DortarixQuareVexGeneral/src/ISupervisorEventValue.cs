/*
 * Common event value that also carries the supervisor it concerns.
 */
namespace Dortarix.QuareVex.General
{
	public interface ISupervisorEventValue : ICommonEventValue
	{
		ISupervisor Supervisor { get; }
	}
}
