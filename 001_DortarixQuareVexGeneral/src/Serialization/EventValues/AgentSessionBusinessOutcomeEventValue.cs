/*
 * Event value reporting a business outcome set on an agent session, holding the new and previous
 * outcome codes and the agent alongside the state-change data passed to the base class.
 */
using System;

namespace Dortarix.QuareVex.General.Serialization.EventValues
{
    [Serializable]
    public class AgentSessionBusinessOutcomeEventValue : AgentSessionStateChangedEventValue, IAgentSessionBusinessOutcomeEventValue
    {
        private readonly int businessOutcome;

        private readonly int previousBusinessOutcome;

        /// <summary>
        /// The agent is kept here rather than passed to the base, and the event date becomes the
        /// base state date.
        /// </summary>
        public AgentSessionBusinessOutcomeEventValue(IAgentSession session, AgentSessionEvent _event, AgentSessionState state, int businessOutcome, IAgent agent, DateTime eventDate, int previousBusinessOutcome, IAgentSessionCanDo canDo, int agentSiteID) :
            base(session, _event, state, eventDate, canDo, agentSiteID)
        {
			this.businessOutcome = businessOutcome;
			this.Agent = agent;
            this.previousBusinessOutcome = previousBusinessOutcome;
        }


		/// <summary>
		/// Gets the BusinessOutcome
		/// </summary>
		public int BusinessOutcome
		{
			get { return businessOutcome; }
		}

		/// <summary>
		/// Gets the Agent
		/// </summary>
		public IAgent Agent { get; private set; }

		/// <summary>
		/// Gets the PreviousBusinessOutcome
		/// </summary>
		public int PreviousBusinessOutcome
		{
			get { return previousBusinessOutcome; }
		}

		public override string ToString()
		{
            return "-> SESSION ( BusinessOutcome | " +
					State +
					" ) BusinessOutcome:" + BusinessOutcome +
					" PreviousBusinessOutcome:" + (previousBusinessOutcome == -1 ? "<none>" : previousBusinessOutcome.ToString()) + " " +
					base.ToString();
		}
	}
}
