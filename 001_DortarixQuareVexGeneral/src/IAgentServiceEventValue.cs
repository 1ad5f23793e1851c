/*
 * Declares the base service event for an agent, adding only the agent to the common event fields.
 */
using Dortarix.QuareVex.General.Remoting;

namespace Dortarix.QuareVex.General
{
	public interface IAgentServiceEventValue : ICommonEventValue
	{
		IAgent Agent { get; }
	}
}
