using System;

namespace Dortarix.QuareVex.General.Statistics.Serialization
{
    /// <summary>Query Allocation Ratio (Agent Active Time/Total Elapsed Time)</summary>
    [Serializable]
    [Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
    public class QueryAllocationRatio : StatisticsQuery
    {
        /// <summary>Query Query Allocation Ratio</summary>
        /// <param name="serviceID">Query ID for the service to query the average time in queue</param>
        public QueryAllocationRatio(int serviceID)
            : base((int)StatisticsQueryVariable.QueryAllocationRatio)
        {
            // With only a service ID the ratio covers the whole service and is not tied to one
            // agent.
            CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryParameter.ServiceID, serviceID));
        }

        /// <summary>Query Query Allocation Ratio</summary>
        /// <param name="serviceID">Query ID for the service to query the average time in queue</param>
        /// <param name="timeWindow">Query time window flags</param>
        public QueryAllocationRatio(int serviceID, QueryTimeWindow timeWindow)
            : base((int)StatisticsQueryVariable.QueryAllocationRatio)
        {
            CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryParameter.ServiceID, serviceID));
            CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryParameter.QueryTimeWindow, (object)timeWindow));
        }

        /// <summary>Query Agent Site Query Allocation Ratio</summary>
        /// <param name="serviceID">Query ID for the service to query the average time in queue</param>
        /// <param name="agentID">Agent ID used to query</param>
        public QueryAllocationRatio(int serviceID, int agentID)
            : base((int)StatisticsQueryVariable.QueryAllocationRatio)
        {
            // (serviceID, agentID) has two ints, so the agent is told apart only by position;
            // passing them the wrong way round still compiles.
            CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryParameter.ServiceID, serviceID));
            CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryParameter.AgentID, agentID));
        }

        /// <summary>Query Agent Site Query Allocation Ratio</summary>
        /// <param name="serviceID">Query ID for the service to query the average time in queue</param>
        /// <param name="agentID">Agent ID used to query</param>
        /// <param name="timeWindow">Query time window flags</param>
        public QueryAllocationRatio(int serviceID, int agentID, QueryTimeWindow timeWindow)
            : base((int)StatisticsQueryVariable.QueryAllocationRatio)
        {
            CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryParameter.ServiceID, serviceID));
            CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryParameter.AgentID, agentID));
            // The agent criterion is added before the window here, which is the reverse of the
            // QuerySiteWrapUpTime overload that takes an agent.
            CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryParameter.QueryTimeWindow, (object)timeWindow));
        }
    }
}
