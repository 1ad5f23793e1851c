/*
 * Delegate for a refer call that targets an agent through a remote callback.
 */
namespace Dortarix.QuareVex.General
{
    public delegate void AsyncRefer(
        Remoting.RemoteCallBackHandler hnd,
        object state,
        IAgent agent);
}
