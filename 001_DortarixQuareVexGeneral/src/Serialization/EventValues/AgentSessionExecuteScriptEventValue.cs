/*
 * Immutable event value asking an agent session to run a script: it records the session, the
 * triggering event, the script text and its language, each exposed through a read-only property.
 */
using System;

namespace Dortarix.QuareVex.General.Serialization.EventValues
{
    /// <summary>
    /// Unlike the other agent session values it does not derive from the state-change base, so it
    /// carries no state, date, capabilities or site ID, and it keeps the default ToString.
    /// </summary>
    [Serializable]
    public class AgentSessionExecuteScriptEventValue : IAgentSessionExecuteScriptEventValue
    {
        private readonly AgentSessionEvent _event;
        private readonly IAgentSession agentSession;
        private readonly string language;
        private readonly string script;

        public AgentSessionExecuteScriptEventValue(IAgentSession agentSession, AgentSessionEvent _event, string script, string language)
        {
            this.agentSession = agentSession;
            this._event = _event;
            this.script = script;
            this.language = language;
        }

		/// <summary>
		/// Gets the AgentSession
		/// </summary>
        public IAgentSession AgentSession
        {
            get
            {
                return this.agentSession;
            }
        }


		/// <summary>
		/// Gets the Event
		/// </summary>
		public AgentSessionEvent Event
		{
			get { return _event; }
		}

		/// <summary>
		/// Gets the Script
		/// </summary>
		public string Script
		{
			get { return script; }
		}

		/// <summary>
		/// Gets the Language
		/// </summary>
		public string Language
		{
			get { return language; }
		}
    }
}
