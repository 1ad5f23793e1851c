using System;

namespace Dortarix.QuareVex.General.Statistics.Serialization
{
    /// <summary>Query Average Agent Alerting Time</summary>
    [Serializable]
    [Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
    public class QueryAllAgentsAlertingTime : StatisticsQuery
    {
        /// <summary>Query Average Agent Alerting Time</summary>
        public QueryAllAgentsAlertingTime()
            : base((int)StatisticsQueryVariable.QueryAllAgentsAlertingTime)
        {
        }

        /// <summary>Query Average Agent Alerting Time</summary>
        /// <param name="serviceID">Query ID for the service to query the average agent alerting time</param>
        public QueryAllAgentsAlertingTime(int serviceID)
            : base((int)StatisticsQueryVariable.QueryAllAgentsAlertingTime)
        {
            // The parameterless constructor adds no criteria at all, so only this and the later
            // overloads limit the query to a single service.
            CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryParameter.ServiceID, serviceID));
        }

        /// <summary>Query Average Agent Alerting Time</summary>
        /// <param name="serviceID">Query ID for the service to query the average agent alerting time</param>
        /// <param name="timeWindow">Query time window flags</param>
        public QueryAllAgentsAlertingTime(int serviceID, QueryTimeWindow timeWindow)
            : base((int)StatisticsQueryVariable.QueryAllAgentsAlertingTime)
        {
            CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryParameter.ServiceID, serviceID));
            // Boxing the window as object sends it down the ObjValue path of
            // StatisticsQueryCriteria.
            CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryParameter.QueryTimeWindow, (object)timeWindow));
        }

        /// <summary>Query Average Agent Alerting Time</summary>
        /// <param name="serviceID">Query ID for the service to query the average agent alerting time</param>
        /// <param name="serviceTimeFormula">Formula used to calculate the service time</param>
        public QueryAllAgentsAlertingTime(int serviceID, ServiceTimeFormula serviceTimeFormula)
            : base((int)StatisticsQueryVariable.QueryAllAgentsAlertingTime)
        {
            CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryParameter.ServiceID, serviceID));            
            // The formula goes in as an int, so it is stored in Value and not in ObjValue.
            CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryParameter.ServiceTimeFormula, (int)serviceTimeFormula));
        }

        /// <summary>Query Average Agent Alerting Time</summary>
        /// <param name="serviceID">Query ID for the service to query the average agent alerting time</param>
        /// <param name="timeWindow">Query time window flags</param>
        /// <param name="serviceTimeFormula">Formula used to calculate the service time</param>
        public QueryAllAgentsAlertingTime(int serviceID, QueryTimeWindow timeWindow, ServiceTimeFormula serviceTimeFormula)
            : base((int)StatisticsQueryVariable.QueryAllAgentsAlertingTime)
        {
            CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryParameter.ServiceID, serviceID));
            CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryParameter.QueryTimeWindow, (object)timeWindow));
            CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryParameter.ServiceTimeFormula, (int)serviceTimeFormula));
        }
    }
}
