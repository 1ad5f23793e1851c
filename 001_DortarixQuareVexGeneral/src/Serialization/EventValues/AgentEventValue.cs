using System;
using System.Diagnostics.CodeAnalysis;

namespace Dortarix.QuareVex.General.Serialization.EventValues
{
	/// <summary>
	/// Common Agent Event Value
	/// </summary>
    [Serializable]
    public class AgentEventValue : CommonEventValue, IAgentEventValue
	{
		/// <summary>
		/// Constructor
		/// </summary>
        /// <param name="agent"></param>
        /// <param name="siteID"></param>
        public AgentEventValue(IAgent agent, int siteID)
        {            
            Agent = agent;
            AgentSiteID = siteID;
        }

		/// <summary>
		/// Gets of set an Agent Object
		/// </summary>
        public IAgent Agent { get; set; }

        /// <summary>
        /// Gets or sets the Agent's site id; used for informational purposes
        /// </summary>
        public int AgentSiteID { get; set; }

		/// <summary>
		/// Returns a string representation for this object
		/// </summary>
		/// <returns>String representation</returns>
        public override string ToString()
        {
            return " + A:" + Agent.AgentID + " + ASITE:" + this.AgentSiteID + " " + base.ToString();
        }
    }
}
