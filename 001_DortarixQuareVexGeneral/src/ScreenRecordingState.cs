/*
 * Screen recording states, numbered 0 to 3, with Stopped as the default.
 */
namespace Dortarix.QuareVex.General
{
    public enum ScreenRecordingState
    {
        Stopped = 0,
        Starting = 1,
        Started = 2,
        Stopping = 3
    }
}
