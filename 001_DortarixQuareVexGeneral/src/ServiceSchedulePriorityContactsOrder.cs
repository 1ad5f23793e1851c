/*
 * Order of priority contacts in a schedule, as 820 or 821.
 */
namespace Dortarix.QuareVex.General
{
	public enum ServiceSchedulePriorityContactsOrder
	{
		AutoRescheduledFirst = 820,

		NewFirst = 821,
	}
}
