/*
 * Delegate for a deliver call that reports through a remote callback handler.
 */
namespace Dortarix.QuareVex.General
{
    public delegate void AsyncDeliver(
		General.Remoting.RemoteCallBackHandler hnd, 
		object state, 
		IAgent agent, 
		bool noEarlyMedia );
}
