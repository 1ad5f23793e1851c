/*
 * Declares an agent event that wraps a message event, with the agent session and a numeric event
 * type code.
 */
using Dortarix.QuareVex.General.Remoting;

namespace Dortarix.QuareVex.General
{
	public interface IAgentMessageEventValue : IAgentEventValue, ICommonEventValue
	{
		IAgentSession AgentSession { get; }

		int EMEventType { get; }

		IMessageEventValue MessageEventValue { get; }
	}
}
