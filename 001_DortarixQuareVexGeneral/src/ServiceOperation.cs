/*
 * Operations on a service, numbered from zero in the order declared.
 */
namespace Dortarix.QuareVex.General
{
	public enum ServiceOperation
	{
		Start,
		Suspend,
		Stop,
        ForceSuspend
	}
}
