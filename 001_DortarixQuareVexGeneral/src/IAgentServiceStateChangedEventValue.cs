/*
 * Declares an agent-to-service assignment event: the operation, the agent, the service and its
 * name.
 */
using Dortarix.QuareVex.General.Remoting;

namespace Dortarix.QuareVex.General
{
	public interface IAgentServiceStateChangedEventValue
	{
		AgentAssignOperation AgentAssignOperation { get; }

		IAgent Agent { get; }

		IService Service { get; }

		string ServiceName { get; }
	}
}
