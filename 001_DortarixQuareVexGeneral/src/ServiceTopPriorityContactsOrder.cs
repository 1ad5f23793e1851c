/*
 * Order of top-priority contacts by delay, as 830 or 831.
 */
namespace Dortarix.QuareVex.General
{
	public enum ServiceTopPriorityContactsOrder
	{
		MostDelayedFirst = 830,

		LeastDelayedFirst = 831,
	}
}
