/*
 * Delegate for a reject call carrying integer result and reason codes.
 */
namespace Dortarix.QuareVex.General
{
    public delegate void AsyncReject(
		Remoting.RemoteCallBackHandler hnd, 
		object state,
		int result,
		int reason );
}
