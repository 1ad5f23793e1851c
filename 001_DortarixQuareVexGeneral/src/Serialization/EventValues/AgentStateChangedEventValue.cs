using System;

namespace Dortarix.QuareVex.General.Serialization.EventValues
{
    /// <summary>
    /// Agent State Changed Event Value
    /// </summary>
    [Serializable]
    public class AgentStateChangedEventValue : AgentEventValue, IAgentStateChangedEventValue
    {
        private readonly AgentState agentState;

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="agent"></param>
        /// <param name="agentState"></param>
        /// <param name="stateDate"></param>
        /// <param name="agentSiteID"></param>
        public AgentStateChangedEventValue(IAgent agent, AgentState agentState, DateTime stateDate, int agentSiteID)
            : base(agent, agentSiteID)
        {
            this.agentState = agentState;
            this.UTCOperationDate = stateDate;
            
        }

        /// <summary>
        /// Gets AgentState
        /// </summary>
        public AgentState AgentState
        {
            [System.Diagnostics.DebuggerStepThrough()]
            get { return agentState; }
        }

        /// <summary>
        /// Returns a string representation of the current object
        /// </summary>
        /// <returns>string representation of the current object</returns>
        public override string ToString()
        {
            return "-> AGENT ( " + AgentState + ") " + base.ToString();
        }
    }
}
