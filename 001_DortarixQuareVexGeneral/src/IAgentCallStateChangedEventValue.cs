/*
 * Declares an agent event for a call state change, pairing the agent session and its allowed
 * actions with the call-control event.
 */
using Dortarix.Tools;
using Dortarix.QuareVex.General.Remoting;

namespace Dortarix.QuareVex.General
{
	public interface IAgentCallStateChangedEventValue : IAgentEventValue, ICommonEventValue
	{
		IAgentSession AgentSession { get; }

		IAgentSessionCanDo CanDo { get; }

		ICallControlStateChangedEventValue CallControlEventValue { get; }
	}
}
