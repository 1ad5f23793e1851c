/*
 * Address processing states; Rescheduled is 100, so Scheduled is 101 and Blocked 102.
 */
namespace Dortarix.QuareVex.General
{
    public enum AddressState
    {
        Done,
        Waiting,
        Executing,
        Failed,
        Discarded,
        Paused,
        Rescheduled=100,
        Scheduled,
        Blocked
    }

}
