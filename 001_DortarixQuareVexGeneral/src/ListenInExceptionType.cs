/*
 * Reasons a listen-in request can fail, numbered 0 to 11. None is zero, so it is also what an
 * unassigned value reads as.
 */
namespace Dortarix.QuareVex.General
{
    public enum ListenInExceptionType
    {
        None = 0,
        NoCurrentCall = 1,
        RequestTimeoutExpired = 2,
        RequestTimeoutToExpire = 3,
        NumberOfTriesExceeded = 4,
        AgentDoesNotSupportScreenRecording = 5,
        ScreenListenInEnded = 6,
        ErrorFetchingHostData = 7,
        NoAvailableScreenRecordingGateways = 8,
        ErrorFechingScreenRecordingGateways = 9,
        OperationNotAllowed = 10,
        CallControlOther = 11,
    }
}
