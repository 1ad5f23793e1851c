/*
 * Pairs a call-control state change with the agent session it occurred in. The constructor passes
 * the session's agent and the site ID to the base class, so agentSession must be non-null. It then
 * stores the rest and assigns stateDate to UTCOperationDate.
 */
using System;

namespace Dortarix.QuareVex.General.Serialization.EventValues
{
	[Serializable]
	public class AgentCallStateChangedEventValue : AgentEventValue, IAgentCallStateChangedEventValue
	{
		private readonly ICallControlStateChangedEventValue callControlEventValue;
		private readonly IAgentSessionCanDo canDo;
		private IAgentSession agentSession;

		public AgentCallStateChangedEventValue(IAgentSession agentSession, IAgentSessionCanDo canDo, ICallControlStateChangedEventValue callControlEventValue,
			DateTime stateDate, int agentSiteID) : base(agentSession.Agent, agentSiteID)
		{
			this.agentSession = agentSession;
			this.canDo = canDo;
			this.callControlEventValue = callControlEventValue;
			UTCOperationDate = stateDate;
		}

		public IAgentSession AgentSession { get => agentSession; set => agentSession = value; }

		public IAgentSessionCanDo CanDo
		{
			get { return canDo; }
		}

		public ICallControlStateChangedEventValue CallControlEventValue
		{
			get { return callControlEventValue; }
		}

		public override string ToString()
		{
			// With Hold and Local set, this reads "-> AGENT CALL ( state | ( Hold Local ) ) AS:"
			// followed by the session ID and the base text.
			return "-> AGENT CALL ( " + callControlEventValue.State + " | " + callControlEventValue.AttributeToString() + " ) AS:" + agentSession.AgentSessionID + base.ToString();
		}
	}
}
