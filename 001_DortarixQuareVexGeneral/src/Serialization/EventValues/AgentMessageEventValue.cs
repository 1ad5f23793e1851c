/*
 * Pairs a message event with the agent session it occurred in and an integer event type. The
 * constructor takes the agent from the session for the base class, so agentSession must be
 * non-null, and assigns stateDate to UTCOperationDate.
 */
using System;

namespace Dortarix.QuareVex.General.Serialization.EventValues
{
	[Serializable]
	public class AgentMessageEventValue : AgentEventValue, IAgentMessageEventValue
	{
		private readonly IMessageEventValue messageEventValue;
		private readonly int eMEventType;

		public AgentMessageEventValue(IAgentSession agentSession, int eMEventType, IMessageEventValue messageEventValue, DateTime stateDate, int agentSiteID) : base(agentSession.Agent, agentSiteID)
		{
			AgentSession = agentSession;
			this.eMEventType = eMEventType;
			this.messageEventValue = messageEventValue;
			UTCOperationDate = stateDate;
		}

		/// <summary>
		/// Settable after construction, unlike the event type and the message value.
		/// </summary>
		public IAgentSession AgentSession { get; set; }

		public int EMEventType
		{
			get { return eMEventType; }
		}

		public IMessageEventValue MessageEventValue
		{
			get { return messageEventValue; }
		}

		public override string ToString()
		{
			return "-> AGENT MESSAGE + " + base.ToString();
		}
	}
}
