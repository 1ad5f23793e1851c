/*
 * States of a list. Stopped is zero, so it is the default value.
 */
namespace Dortarix.QuareVex.General
{
    public enum ListState
    {
        Stopped = 0,
        Paused = 1,
        Started = 2,
        Stopping = 3
    }
}
