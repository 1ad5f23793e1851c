/*
 * Marks a requested wrap-up on an agent session; it adds no data to the state-change base, so the
 * type alone identifies the event, and its ToString only prefixes a RequestedWrapup tag and the
 * state.
 */
using System;

namespace Dortarix.QuareVex.General.Serialization.EventValues
{
    [Serializable]
    public class AgentSessionRequestedWrapupEventValue : AgentSessionStateChangedEventValue, IAgentSessionRequestedWrapupEventValue
    {
		public AgentSessionRequestedWrapupEventValue(IAgentSession agentSession, AgentSessionEvent _event, AgentSessionState state, DateTime stateDate, IAgentSessionCanDo canDo, int agentSiteID) :
			base( agentSession, _event, state, stateDate, canDo, agentSiteID)
		{

		}

		public override string ToString()
		{
            return "-> AGENTSESSION ( RequestedWrapup | " +
					State +
					" ) " +
					base.ToString();
		}
    }
}
