/*
 * Agent session state-change value that also carries a wrap-up time for an extended wrap-up, set
 * once in the constructor and exposed through a get-only property.
 */
using System;

namespace Dortarix.QuareVex.General.Serialization.EventValues
{
    [Serializable]
    public class AgentSessionExtendedWrapupEventValue : AgentSessionStateChangedEventValue, IAgentSessionExtendedWrapupEventValue
    {
		public int WrapupTime { get; }

        public AgentSessionExtendedWrapupEventValue(IAgentSession agentSession, AgentSessionEvent _event, AgentSessionState state, DateTime stateDate, IAgentSessionCanDo canDo, int agentSiteID, int wrapupTime) :
            base(agentSession, _event, state, stateDate, canDo, agentSiteID)
        {
			this.WrapupTime = wrapupTime;
		}

        public override string ToString()
        {
            // Prefixes the state and the wrap-up time to the base description.
            return "-> AGENTSESSION ( ExtendedWrapup | " +
					State +
					" ) WrapupTime:" + WrapupTime + " " +
					base.ToString();
        }
    }
}
