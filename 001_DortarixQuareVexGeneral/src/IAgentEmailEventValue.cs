/*
 * Declares an agent event that wraps an email event, with the agent session and a numeric event
 * type code.
 */
using Dortarix.QuareVex.General.Remoting;

namespace Dortarix.QuareVex.General
{
	public interface IAgentEmailEventValue : IAgentEventValue, ICommonEventValue
	{
		IAgentSession AgentSession { get; }

		int EMEventType { get; }

		IEmailEventValue EmailEventValue { get; }
	}
}
