/*
 * State-change value reporting a failed screen recording, adding only the record token of that
 * recording.
 */
using System;
using Dortarix.QuareVex.General.Stateless;

namespace Dortarix.QuareVex.General.Serialization.EventValues
{
    [Serializable]
    public class AgentSessionScreenRecordingFailed : AgentSessionStateChangedEventValue, IAgentSessionScreenRecordingFailedEventValue
    {
        private readonly string recordToken;

		/// <summary>
		/// The failure time in UTC is passed to the base as the state date; canDo comes before
		/// state here, the reverse of the base argument order.
		/// </summary>
		public AgentSessionScreenRecordingFailed(IAgentSession agentSession, AgentSessionEvent _event, IAgentSessionCanDo canDo, AgentSessionState state, int siteID, string recordToken, DateTime UTCFailed) :
			base( agentSession, _event, state, UTCFailed, canDo, siteID)
		{
			this.recordToken = recordToken;
		}

		public string RecordToken
		{
			get { return this.recordToken; }
		}

		public override string ToString()
		{
			return "-> AGENTSESSION ( ScreenRecordingFailed ) RecordToken:" + recordToken + base.ToString();
		}
    }
}
