using System;

namespace Dortarix.QuareVex.General.Statistics.Serialization
{
    /// <summary>Query Average Agent Interactions Abandoned</summary>
    [Serializable]
    [Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
    public class QueryAllAgentsInteractionsAbandoned : StatisticsQuery
    {
        /// <summary>Query Average Agent Interactions Abandoned</summary>
        public QueryAllAgentsInteractionsAbandoned()
            : base((int)StatisticsQueryVariable.QueryAllAgentsInteractionsAbandoned)
        {
        }

        /// <summary>Query Average Agent Interactions Abandoned</summary>
        /// <param name="serviceID">Query ID for the service to query the average agent interactions abandoned</param>
        public QueryAllAgentsInteractionsAbandoned(int serviceID)
            : base((int)StatisticsQueryVariable.QueryAllAgentsInteractionsAbandoned)
        {
            // The parameterless overload queries across all services, while this one narrows the
            // result to a single service.
            CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryParameter.ServiceID, serviceID));
        }

        /// <summary>Query Average Agent Interactions Abandoned</summary>
        /// <param name="serviceID">Query ID for the service to query the average agent interactions abandoned</param>
        /// <param name="timeWindow">Query time window flags</param>
        public QueryAllAgentsInteractionsAbandoned(int serviceID, QueryTimeWindow timeWindow)
            : base((int)StatisticsQueryVariable.QueryAllAgentsInteractionsAbandoned)
        {
            CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryParameter.ServiceID, serviceID));
            // The window is boxed to object, so it is stored in ObjValue.
            CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryParameter.QueryTimeWindow, (object)timeWindow));
        }

        /// <summary>
        /// This constructor is no longer supported, the query to accomplish this it 
        /// with AlertingSecondsMin and QueryTimeWindow (Start-Now)
        /// </summary>
        /// <param name="serviceID"></param>
        /// <param name="afterSLA"></param>
        [Obsolete("This is no longer a valid query.", true)]
        public QueryAllAgentsInteractionsAbandoned(int serviceID, bool afterSLA)
            : base((int)StatisticsQueryVariable.QueryAllAgentsInteractionsAbandoned)
        {
            // true maps to 1 and false to 0. The obsolete-as-error attribute keeps callers from
            // reaching this code.
            int intAfterSLA = afterSLA ? 1 : 0;
            CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryParameter.ServiceID, serviceID));
            CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryParameter.AfterSLAFlag, intAfterSLA));
        }

        /// <summary>
        /// This constructor is no longer supported, the query to accomplish this it 
        /// with AlertingSecondsMin and QueryTimeWindow (Start-Now)
        /// </summary>
        /// <param name="serviceID"></param>
        /// <param name="timeWindow"></param>
        /// <param name="afterSLA"></param>
        [Obsolete("This is no longer a valid query.", true)]
        public QueryAllAgentsInteractionsAbandoned(int serviceID, QueryTimeWindow timeWindow, bool afterSLA)
            : base((int)StatisticsQueryVariable.QueryAllAgentsInteractionsAbandoned)
        {
            // The obsolete after-SLA variant adds the flag after the window. Nothing can call it,
            // because it is marked obsolete as an error.
            int intAfterSLA = afterSLA ? 1 : 0;
            CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryParameter.ServiceID, serviceID));
            CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryParameter.QueryTimeWindow, (object)timeWindow));
            CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryParameter.AfterSLAFlag, intAfterSLA));
        }
    }
}
