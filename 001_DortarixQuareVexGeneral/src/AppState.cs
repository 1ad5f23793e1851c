/*
 * Application lifecycle states, including start and stop failures, each taking its number from the
 * matching GeneralEvent member.
 */
namespace Dortarix.QuareVex.General
{
    public enum AppState
    {
        Stopped = (int)GeneralEvent.AppStateStopped,
        Running = (int)GeneralEvent.AppStateRunning,
        Stopping = (int)GeneralEvent.AppStateStopping,
        Starting = (int)GeneralEvent.AppStateStarting,
        StartError = (int)GeneralEvent.AppStateStartError,
        StopError = (int)GeneralEvent.AppStateStopError
    }
}
