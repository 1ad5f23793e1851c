using System;

namespace Dortarix.QuareVex.General.Serialization.EventValues
{
    /// <summary>
    /// Agent State Changed To Reserved Event Value
    /// </summary>
    [Serializable]
    public class AgentStateChangedToReservedEventValue : AgentStateChangedEventValue, IAgentStateChangedToReservedEventValue
    {
        private readonly bool deliverViaACD;

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="agent"></param>
        /// <param name="deliverViaACD"></param>
        /// <param name="stateDate"></param>
        /// <param name="agentSiteID"></param>
        public AgentStateChangedToReservedEventValue(IAgent agent, bool deliverViaACD, DateTime stateDate, int agentSiteID)
            : base(agent, AgentState.Reserved, stateDate, agentSiteID)
        {
            this.deliverViaACD = deliverViaACD;
        }

        /// <summary>
        /// Gets DeliverViaACD
        /// </summary>
        public bool DeliverViaACD
        {
            [System.Diagnostics.DebuggerStepThrough()]
            get { return deliverViaACD; }
        }

        /// <summary>
        /// Returns a string representation for the current object
        /// </summary>
        /// <returns>A string representation for the current object</returns>
        public override string ToString()
        {
            return base.ToString() + " (DeliverViaACD=" + DeliverViaACD.ToString() + ")";
        }
    }
}
