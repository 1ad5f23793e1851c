using System;

namespace Dortarix.QuareVex.General.Serialization.EventValues
{
    /// <summary>
    /// Agent Set Extension Event Value
    /// </summary>
    [Serializable]
    public class AgentSetExtensionEventValue : AgentEventValue, IAgentSetExtensionEventValue
	{
		private readonly AgentExtensionState agentExtensionState;
		private readonly string extension;

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="agent"></param>
		/// <param name="extension"></param>
		/// <param name="agentExtensionState"></param>
		/// <param name="stateDate"></param>
		/// <param name="agentSiteID"></param>
        public AgentSetExtensionEventValue(IAgent agent, string extension, AgentExtensionState agentExtensionState,
            DateTime stateDate, int agentSiteID)
			: base(agent, agentSiteID)
		{
			this.extension = extension;
			this.agentExtensionState = agentExtensionState;
			this.UTCOperationDate = stateDate;
			
		}

		/// <summary>
		/// Gets Extension
		/// </summary>
		public string Extension
		{
			[System.Diagnostics.DebuggerStepThrough()]
			get { return extension; }
		}

		/// <summary>
		/// Gets AgentExtensionState
		/// </summary>
		public AgentExtensionState AgentExtensionState
		{
			[System.Diagnostics.DebuggerStepThrough()]
			get { return agentExtensionState; }
		}

		/// <summary>
		/// Returns a string representation of the current object
		/// </summary>
		/// <returns>string representation of the current object</returns>
		public override string ToString()
		{
			return "-> AGENT EXTENSION ( " + AgentExtensionState + " ) Extension:" + Extension + base.ToString();
		}
	}
}
