/*
 * Supervisor help readiness by supervisor ID: two setters that take a callback, and a synchronous
 * read of the current SupervisorReadiness.
 */
namespace Dortarix.QuareVex.General.Stateless 
{
	public interface ISupervisorStateless
	{
		void SetReadyForHelp(int supervisorID, Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler cb, object state);
		void SetNotReadyForHelp(int supervisorID, Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler cb, object state);
		SupervisorReadiness GetReadinessState(int supervisorID);
	}
}
