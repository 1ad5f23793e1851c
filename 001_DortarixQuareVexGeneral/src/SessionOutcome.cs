/*
 * Final outcomes of a session, numbered consecutively from 3500 to 3505.
 */
namespace Dortarix.QuareVex.General
{
	public enum SessionOutcome
	{
		Done				= 3500,
		Discarded			= 3501,
		Failed				= 3502,
		Rescheduled			= 3503,
        CancelledDistribution = 3504,
        RolledBack          = 3505
	}
}
