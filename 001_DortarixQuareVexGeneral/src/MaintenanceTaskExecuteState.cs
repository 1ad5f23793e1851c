/*
 * Execution states of a maintenance task, numbered 0 to 3.
 */
namespace Dortarix.QuareVex.General
{
	public enum MaintenanceTaskExecuteState
	{
		Idle = 0,
		ToExecute = 1,
		Done = 2,
		Error = 3
	}
}
