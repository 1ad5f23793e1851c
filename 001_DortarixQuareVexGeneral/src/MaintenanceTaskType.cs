/*
 * Kinds of maintenance task, numbered consecutively from 175.
 */
namespace Dortarix.QuareVex.General
{
	public enum MaintenanceTaskType
	{
		PostUpgradeTask = 175,
		CleanupTask = 176,
        PostUpgradeTaskCode = 177
	}
}
