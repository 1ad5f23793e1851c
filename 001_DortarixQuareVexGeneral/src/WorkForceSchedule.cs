/*
 * Scheduled workforce action, numbered 0 to 2: none, break or logout.
 */
namespace Dortarix.QuareVex.General
{
    public enum WorkForceSchedule
    {
        None = 0,
        Break = 1,
        Logout = 2
    }
}
