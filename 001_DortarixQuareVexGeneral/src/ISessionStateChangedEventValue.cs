/*
 * Event value for a session state change, carrying the session, the event, the state, the service
 * and a call site ID.
 */
namespace Dortarix.QuareVex.General
{
    public interface ISessionStateChangedEventValue : ICommonEventValue
    {
        ISession Session { get; }
        SessionEvent Event { get; }
        SessionState State { get; }
        IService Service { get; }
        int CallSiteID{ get; }
    }
}
