/*
 * Contact processing states, explicitly numbered 0 to 8, including list-level and shelved states.
 */
namespace Dortarix.QuareVex.General
{
    public enum ContactState
    {
        Done = 0,
        Waiting = 1,
        Executing = 2,
        Failed = 3,
        Discarded = 4,
        Paused = 5,
        StoppedList = 6,
        PausedList = 7,
        Shelved=8
    }
}
