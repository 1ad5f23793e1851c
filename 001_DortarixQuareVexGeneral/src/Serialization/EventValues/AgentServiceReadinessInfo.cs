using System;

namespace Dortarix.QuareVex.General.Serialization.EventValues
{
    /// <summary>
    /// Agent Service Readiness Info
    /// </summary>
    [Serializable]
    public class AgentServiceReadinessInfo : IAgentServiceReadinessInfo
    {
        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="service"></param>
        /// <param name="serviceName"></param>
        /// <param name="changedNotReadyReason"></param>
        /// <param name="previousAgentReadinessState"></param>
        /// <param name="previousAgentReadinessStateDate"></param>
        /// <param name="previousNotReadyReasonID"></param>
        /// <param name="previousNotReadyReasonName"></param>
        public AgentServiceReadinessInfo(IService service, string serviceName, bool changedNotReadyReason,
            AgentReadiness previousAgentReadinessState, DateTime previousAgentReadinessStateDate, int previousNotReadyReasonID,
            string previousNotReadyReasonName)
        {
            this.Service = service;
            this.ServiceName = serviceName;
            this.ChangedNotReadyReason = changedNotReadyReason;
            this.PreviousAgentReadinessState = previousAgentReadinessState;
            this.PreviousAgentReadinessStateDate = previousAgentReadinessStateDate;
            this.PreviousNotReadyReasonID = previousNotReadyReasonID;
            this.PreviousNotReadyReasonName = previousNotReadyReasonName;
        }

        /// <summary>
        /// Gets Service
        /// </summary>
        public IService Service { get; private set; }

        /// <summary>
        /// Gets ServiceName
        /// </summary>
        public string ServiceName { get; private set; }

        /// <summary>
        /// Gets ChangedNotReadyReason
        /// </summary>
        public bool ChangedNotReadyReason { get; private set; }

        /// <summary>
        /// Gets PreviousAgentReadinessState
        /// </summary>
        public AgentReadiness PreviousAgentReadinessState { get; private set; }

        /// <summary>
        /// Gets PreviousAgentReadinessStateDate
        /// </summary>
        public DateTime PreviousAgentReadinessStateDate { get; private set; }

        /// <summary>
        /// Gets PreviousNotReadyReasonID
        /// </summary>
        public int PreviousNotReadyReasonID { get; private set; }

        /// <summary>
        /// Gets PreviousNotReadyReasonName
        /// </summary>
        public string PreviousNotReadyReasonName { get; private set; }

        /// <summary>
        /// Returns a string which represents this instance
        /// </summary>
        /// <returns>string which represents this instance</returns>
        public override string ToString()
        {
            return "SR:" + this.Service.ServiceID.ToString() + ", ServiceName: " + this.ServiceName
              + ", CHNRR:" + this.ChangedNotReadyReason.ToString()
              + ", PreviousAgentReadinessStateDate: " + this.PreviousAgentReadinessStateDate
              + ", PreviousAgentReadinessState: " + this.PreviousAgentReadinessState
              + ", PreviousNotReadyReasonID: " + this.PreviousNotReadyReasonID
              + ", PreviousNotReadyReasonName: " + this.PreviousNotReadyReasonName;
        }
    }
}
