/*
 * State-change value reporting a started screen recording, carrying the output file name, the
 * record token and whether automatic recording is shown, all read-only after construction.
 */
using Dortarix.QuareVex.General.Stateless;
using System;

namespace Dortarix.QuareVex.General.Serialization.EventValues
{
    [Serializable]
    public class AgentSessionScreenRecordingStarted : AgentSessionStateChangedEventValue, IAgentSessionScreenRecordingStartedEventValue
    {
        private readonly string filename;
		private readonly string recordToken;
        private readonly bool showAutomaticRecording;

		public string Filename
		{
			get { return this.filename; }
        }

		public string RecordToken
		{
			get { return this.recordToken; }
		}

		public bool ShowAutomaticRecording
		{
			get { return this.showAutomaticRecording; }
		}

		/// <summary>
		/// The UTC start time becomes the base state date; as in the failed and stopped values,
		/// canDo comes before state, so callers must not follow the base constructor's order.
		/// </summary>
		public AgentSessionScreenRecordingStarted(IAgentSession agentSession, AgentSessionEvent _event, IAgentSessionCanDo canDo, AgentSessionState state, int siteID, DateTime UTCStarted, string filename, string recordToken, bool showAutomaticRecording) :
			base(agentSession, _event, state, UTCStarted, canDo, siteID)
		{
			this.filename = filename;
			this.recordToken = recordToken;
			this.showAutomaticRecording = showAutomaticRecording;
		}
        
		public override string ToString()
		{
			return "-> AGENTSESSION ( ScreenRecordingStarted ) Filename:" + this.Filename + ", RecordToken:" + this.recordToken + ", ShowAutomaticRecording:" + this.ShowAutomaticRecording.ToString() + base.ToString();
		}
    }
}
