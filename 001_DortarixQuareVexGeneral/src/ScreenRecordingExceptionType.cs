/*
 * Reasons screen recording failed. None is zero, so it is the default.
 */
namespace Dortarix.QuareVex.General
{
    public enum ScreenRecordingExceptionType
    {
        None = 0,
        NotSuitableForScreenRecording = 1,
        NoAvailableGateways = 2,
        UnableToStartScreenRecording = 3
    }
}
