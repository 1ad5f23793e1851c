/*
 * Service states numbered 600 to 603, with Suspending placed after Suspended.
 */
namespace Dortarix.QuareVex.General
{
    public enum ServiceState
    {
        Stopped = 600,
        Started = 601,
        Suspended = 602,
        Suspending = 603
	}
}
