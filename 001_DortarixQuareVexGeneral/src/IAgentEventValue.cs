/*
 * Declares the base agent event, which adds the agent and its site ID to the common event fields.
 */
using Dortarix.QuareVex.General.Remoting;

namespace Dortarix.QuareVex.General
{
	public interface IAgentEventValue : ICommonEventValue
	{
		IAgent Agent { get; }

		int AgentSiteID { get; }
	}
}
