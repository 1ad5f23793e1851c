using System;

namespace Dortarix.QuareVex.General.Serialization.EventValues
{
    /// <summary>
    /// Common Agent Service Event Value
    /// </summary>
    [Serializable]
    public class AgentServiceEventValue : CommonEventValue, IAgentServiceEventValue
    {
        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="agent"></param>
        public AgentServiceEventValue(IAgent agent)
        {
            Agent = agent;
        }

        /// <summary>
        /// Gets or sets an Agent Object
        /// </summary>
        public IAgent Agent { get; set; }

        /// <summary>
        /// Returns a string representation for this object
        /// </summary>
        /// <returns>String representation</returns>
        public override string ToString()
        {
            return base.ToString() + ", A:" + Agent.AgentID;
        }
    }
}
