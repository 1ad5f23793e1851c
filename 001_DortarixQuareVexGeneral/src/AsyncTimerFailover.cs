/*
 * Timer delegate matching AsyncSetTimer, plus a second callback handler used for failover.
 */
namespace Dortarix.QuareVex.General
{
    public delegate int AsyncSetTimerFailover(
        Remoting.RemoteCallBackHandler hnd, 
        Remoting.RemoteCallBackHandler failOver,
        object state,
        int dueTime, 
        int period );

}
