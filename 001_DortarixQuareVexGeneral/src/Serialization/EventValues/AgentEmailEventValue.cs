/*
 * Pairs an email event with the agent session it occurred in and an integer event type. The
 * constructor takes the agent from the session for the base class, so agentSession must be
 * non-null, and assigns stateDate to UTCOperationDate.
 */
using System;

namespace Dortarix.QuareVex.General.Serialization.EventValues
{
	[Serializable]
	public class AgentEmailEventValue : AgentEventValue, IAgentEmailEventValue
	{
		private readonly IEmailEventValue emailEventValue;
		private readonly int eMEventType;

		public AgentEmailEventValue(IAgentSession agentSession, int eMEventType, IEmailEventValue emailEventValue, DateTime stateDate, int agentSiteID) : base(agentSession.Agent, agentSiteID)
		{
			AgentSession = agentSession;
			this.eMEventType = eMEventType;
			this.emailEventValue = emailEventValue;
			UTCOperationDate = stateDate;
		}

		/// <summary>
		/// Settable after construction, unlike the event type and the email value.
		/// </summary>
		public IAgentSession AgentSession { get; set; }

		public int EMEventType
		{
			get { return eMEventType; }
		}

		public IEmailEventValue EmailEventValue
		{
			get { return emailEventValue; }
		}

		public override string ToString()
		{
			return "-> AGENT EMAIL + " + base.ToString();
		}
	}
}
