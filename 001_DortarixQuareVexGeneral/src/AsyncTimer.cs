/*
 * Delegate that sets a timer with a due time and period, returning an int.
 */
namespace Dortarix.QuareVex.General
{
    public delegate int AsyncSetTimer(
        Remoting.RemoteCallBackHandler hnd, 
        object state,
        int dueTime, 
        int period );
}
