/*
 * How a maintenance task is triggered: manually, on a schedule or at boot.
 */
namespace Dortarix.QuareVex.General
{
	public enum MaintenanceTaskExecuteType
	{
		Manual = 190,
		ScheduledTask = 191,
		ExecuteOnBoot = 192
	}
}
