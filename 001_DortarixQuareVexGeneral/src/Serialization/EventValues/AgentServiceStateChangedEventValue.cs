using System;
using Dortarix.QuareVex.General.Stateless;

namespace Dortarix.QuareVex.General.Serialization.EventValues
{
	/// <summary>
	/// class represeting a event value when the AGENT ADD/REMOVE/CHANGE_ASSIGN_PROPERTIES event is triggered.
	/// </summary>
    [Serializable]
    public class AgentServiceStateChangedEventValue : IAgentServiceStateChangedEventValue
    {
        /// <summary>
        /// Values are stored without checks, and Agent stays publicly settable after construction.
        /// </summary>
        public AgentServiceStateChangedEventValue(AgentAssignOperation agentAssignOperation, IAgent agent, IService service, string serviceName)
        {
            AgentAssignOperation = agentAssignOperation;
			Agent = agent;
            Service = service;
			ServiceName = serviceName;
        }

		/// <summary>
		/// Gets the Agent Assign Operation
		/// </summary>
		public AgentAssignOperation AgentAssignOperation { get; private set; }

		/// <summary>
		/// Gets the Agent
		/// </summary>
		public IAgent Agent { get; set; }

		/// <summary>
		/// Gets the Service
		/// </summary>
        public IService Service { get; private set; }

		/// <summary>
		/// Gets the ServiceName
		/// </summary>
		public string ServiceName { get; private set; }


		/// <summary>
		/// Dereferences Agent and Service with no null check, so logging needs both to be set.
		/// </summary>
		public override string ToString()
		{
            return "-> AGENT SERVICE ( " + AgentAssignOperation + " ) A:" + Agent.AgentID + ", SR:" + Service.ServiceID + ", ServiceName:" + ServiceName;
		}
    }
}
