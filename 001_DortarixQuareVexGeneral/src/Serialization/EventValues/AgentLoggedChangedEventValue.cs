using System;
using System.Collections;

namespace Dortarix.QuareVex.General.Serialization.EventValues
{
    /// <summary>
    /// Agent Logged Event Value
    /// </summary>
    [Serializable]
    public class AgentLoggedChangedEventValue : AgentEventValue, IAgentLoggedChangedEventValue
    {
        private readonly AgentLogged agentLoggedState;
        private readonly DateTime previousStateDate;
        private IAgentServiceList agentServiceList;
        private IAgentData agentData;
        private IAgentCanDo agentCandDo;
        private WorkForceSchedule automaticSchedule;

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="agent"></param>
        /// <param name="agentLoggedState"></param>
        /// <param name="stateDate"></param>
        /// <param name="previousStateDate"></param>
        /// <param name="agentSiteID"></param>
        public AgentLoggedChangedEventValue(IAgent agent, AgentLogged agentLoggedState, DateTime stateDate, DateTime previousStateDate, int agentSiteID)
          : base(agent, agentSiteID)
        {
            this.agentLoggedState = agentLoggedState;
            this.previousStateDate = previousStateDate;
            this.UTCOperationDate = stateDate;            
        }

        public AgentLoggedChangedEventValue(IAgent agent, AgentLogged agentLoggedState, DateTime stateDate, DateTime previousStateDate, int agentSiteID,
            IAgentServiceList agentServiceList, IAgentData agentData, IAgentCanDo agentCanDo, WorkForceSchedule automaticSchedule)
            : base(agent, agentSiteID)
        {
            this.agentLoggedState = agentLoggedState;
            this.previousStateDate = previousStateDate;    
            this.automaticSchedule = automaticSchedule;        
            this.UTCOperationDate = stateDate;
            this.agentServiceList = agentServiceList;
            this.agentData = agentData;
            this.agentCandDo = agentCanDo;
        }



        /// <summary>
        /// Gets AgentLoggedState
        /// </summary>
        public AgentLogged AgentLoggedState
        {
            get { return agentLoggedState; }
        }

        /// <summary>
        /// Gets PreviousStateDate
        /// </summary>
        public DateTime PreviousStateDate
        {
            get { return previousStateDate; }
        }

        /// <summary>
        /// Gets Agent Services
        /// </summary>
        public IList AgentServices
        {
            get
            {
                if (agentServiceList == null) return new ArrayList();
                IList agentServices = new ArrayList(agentServiceList.Count);
                for (int i = 0; i < agentServiceList.Count; i++)
                {
                    int serviceId = agentServiceList[i].Service.ServiceID;
                    agentServices.Add(serviceId);
                }

                return agentServices;
            }
        }

        /// <summary>
        /// Gets AgentServiceList
        /// </summary>
        public IAgentServiceList AgentServiceList
        {
            get { return agentServiceList; }
        }

        /// <summary>
        /// Gets AgentData
        /// </summary>
        public IAgentData AgentData
        {
            get { return agentData; }
        }

        /// <summary>
        /// Gets CanDo
        /// </summary>
        public IAgentCanDo CanDo
        {
            get { return agentCandDo; }
        }

        /// <summary>
        /// Gets a boolean value indicating whether the Logout was Automatic by means of 
        /// CoreWFM.
        /// </summary>
        public bool AutomaticLogout
        {
            get { return this.automaticSchedule == WorkForceSchedule.Logout; }
        }

        /// <summary>
        /// Returns a string representation of the current object
        /// </summary>
        /// <returns>string representation of the current object</returns>
        public override string ToString()
        {
            return "-> AGENT LOG ( " + AgentLoggedState + ")" + base.ToString()
                + " PreviousStateDate:" + PreviousStateDate;
        }
    }
}
