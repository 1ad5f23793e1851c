/*
 * Event value for an agent session's assign-service signal. It extends the session state-change
 * value with the assigned service and its name, the script URL, a chroma filter profile file name,
 * a home-tab flag and the script validation setting, all fixed at construction.
 */
using System;
using Dortarix.QuareVex.General.Stateless;

namespace Dortarix.QuareVex.General.Serialization.EventValues
{
	/// <summary>
	/// class represeting a event value when the agent session assigns service signal.
	/// </summary>
    [Serializable]
    public class AgentSessionAssignServiceEventValue : AgentSessionStateChangedEventValue, IAgentSessionAssignServiceEventValue
    {
        /// <summary>
        /// Session, event, state, date, capabilities and site ID go to the base constructor; the
        /// remaining arguments are stored here behind private setters, so the value cannot change
        /// after construction.
        /// </summary>
        public AgentSessionAssignServiceEventValue(IAgentSession agentSession, AgentSessionEvent _event, AgentSessionState state, DateTime stateDate, IAgentSessionCanDo canDo, IService service, string serviceName, string scriptUrl, int agentSiteID, string chromaFilterProfileFilename, bool useHomeTab, ValidateAgentScript validateAgentScript) :
            base(agentSession, _event, state, stateDate, canDo, agentSiteID)
        {
            Service = service;
            ServiceName = serviceName;
            ScriptUrl = scriptUrl;
            this.ChromaFilterProfileFilename = chromaFilterProfileFilename;
            this.UseHomeTab = useHomeTab;
            this.ValidateAgentScript = validateAgentScript;
        }
		public IService Service { get; private set; }
		public string ServiceName { get; private set; }
		public string ScriptUrl { get; private set; }
		public string ChromaFilterProfileFilename { get; private set; }
		public bool UseHomeTab { get; private set; }
		public ValidateAgentScript ValidateAgentScript { get; private set; }

		public override string ToString()
		{
			// A null Service prints as NULL instead of a service ID, and the base description is
			// appended last.
			return "-> AGENTSESSION ( AssignService | " +
					State + 
					" ) SR:" + (Service == null ? "NULL" : Service.ServiceID.ToString()) + 
					" ServiceScriptURL:" + ScriptUrl +
					" ChromaFilterProfile:" + ChromaFilterProfileFilename +
					" UseHomeTab: " + UseHomeTab  +
					" ValidateAgentScript:" + this.ValidateAgentScript + " " +
					base.ToString();
		}
    }
}
