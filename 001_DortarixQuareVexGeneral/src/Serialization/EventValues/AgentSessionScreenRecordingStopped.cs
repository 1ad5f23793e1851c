/*
 * State-change value reporting a stopped screen recording; it adds only the record token, the same
 * kind of token carried by the started and failed values.
 */
using System;
using Dortarix.QuareVex.General.Stateless;

namespace Dortarix.QuareVex.General.Serialization.EventValues
{
    [Serializable]
    public class AgentSessionScreenRecordingStopped : AgentSessionStateChangedEventValue, IAgentSessionScreenRecordingStoppedEventValue
    {
        private readonly string recordToken;

		/// <summary>
		/// The UTC stop time is handed to the base as the state date, with canDo before state as in
		/// the other screen recording values.
		/// </summary>
		public AgentSessionScreenRecordingStopped(IAgentSession agentSession, AgentSessionEvent _event, IAgentSessionCanDo canDo, AgentSessionState state, int siteID, string recordToken, DateTime UTCStopped) :
            base(agentSession, _event, state, UTCStopped, canDo, siteID)
        {
			this.recordToken = recordToken;
        }

		public string RecordToken
		{
			get { return this.recordToken; }
		}

        public override string ToString()
		{
            return "-> AGENTSESSION ( ScreenRecordingStopped ) RecordToken:" + recordToken + base.ToString();
        }
    }
}
