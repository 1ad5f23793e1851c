using System;

namespace Dortarix.QuareVex.General.Statistics.Serialization
{
    /// <summary>Query Average Agent Interactions Handled</summary>
    [Serializable]
    [Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
    public class QueryAllAgentsInteractionsHandled : StatisticsQuery
    {
        /// <summary>Query Average Agent Interactions Handled</summary>
        public QueryAllAgentsInteractionsHandled()
            : base((int)StatisticsQueryVariable.QueryAllAgentsInteractionsHandled)
        {
        }

        /// <summary>Query Average Agent Interactions Handled</summary>
        /// <param name="serviceID">Query ID for the service to query the average agent interactions handled</param>
        public QueryAllAgentsInteractionsHandled(int serviceID)
            : base((int)StatisticsQueryVariable.QueryAllAgentsInteractionsHandled)
        {
            // With no time window given, no QueryTimeWindow criterion is added and the service
            // applies its default window.
            CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryParameter.ServiceID, serviceID));
        }

        /// <summary>Query Average Agent Interactions Handled</summary>
        /// <param name="serviceID">Query ID for the service to query the average agent interactions handled</param>
        /// <param name="timeWindow">Query time window flags</param>
        public QueryAllAgentsInteractionsHandled(int serviceID, QueryTimeWindow timeWindow)
            : base((int)StatisticsQueryVariable.QueryAllAgentsInteractionsHandled)
        {
            CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryParameter.ServiceID, serviceID));
            CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryParameter.QueryTimeWindow, (object)timeWindow));
        }

        /// <summary>Query Average Agent Interactions Handled By Secs Alerting</summary>
        /// <param name="serviceID">Query ID for the service to query the average 
        /// agent interactions handled By</param>
        /// <param name="minAlertingSecs">Query minimum alerting seconds</param>
        /// <param name="maxAlertingSecs">Query maximum alerting seconds</param>
        public QueryAllAgentsInteractionsHandled(
            int serviceID, int minAlertingSecs, int maxAlertingSecs)
            : base((int)StatisticsQueryVariable.QueryAllAgentsInteractionsHandled)
        {
            CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryParameter.ServiceID, serviceID));
            // The min and max bounds are passed through as given, and nothing here checks that min
            // is at most max or that either is non-negative.
            CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryParameter.AlertingSecondsMin, minAlertingSecs));
            CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryParameter.AlertingSecondsMax, maxAlertingSecs));
        }

        /// <summary>
        /// This constructor is no longer supported, the query to accomplish this it 
        /// with AlertingSecondsMin and QueryTimeWindow (Start-Now)
        /// </summary>
        /// <param name="serviceID"></param>
        /// <param name="afterSLA"></param>
        [Obsolete("This is no longer a valid query.", true)]
        public QueryAllAgentsInteractionsHandled(int serviceID, bool afterSLA)
            : base((int)StatisticsQueryVariable.QueryAllAgentsInteractionsHandled)
        {
            // The flag is sent as 1 or 0 because an int criterion carries no bool. This overload
            // is obsolete as an error, so no caller can compile against it.
            int intAfterSLA = afterSLA ? 1 : 0;
            CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryParameter.ServiceID, serviceID));
            CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryParameter.AfterSLAFlag, intAfterSLA));
        }

        /// <summary>Query Average Agent Interactions Handled After SLA Alerting</summary>
        /// <param name="serviceID">Query ID for the service to query the average 
        /// agent interactions handled By</param>
        /// <param name="timeWindow">Query time window flags</param>
        /// <param name="minAlertingSecs">Query minimum alerting seconds</param>
        /// <param name="maxAlertingSecs">Query maximum alerting seconds</param>
        public QueryAllAgentsInteractionsHandled(
            int serviceID, QueryTimeWindow timeWindow, int minAlertingSecs, int maxAlertingSecs)
            : base((int)StatisticsQueryVariable.QueryAllAgentsInteractionsHandled)
        {
            CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryParameter.ServiceID, serviceID));
            CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryParameter.QueryTimeWindow, (object)timeWindow));
            // Here the bounds are combined with a time window. A window running from the start
            // until now, together with a minimum alerting time, takes the place of the removed
            // after-SLA flag.
            CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryParameter.AlertingSecondsMin, minAlertingSecs));
            CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryParameter.AlertingSecondsMax, maxAlertingSecs));
        }

        /// <summary>
        /// This constructor is no longer supported, the query to accomplish this it 
        /// with AlertingSecondsMin and QueryTimeWindow (Start-Now)
        /// </summary>
        /// <param name="serviceID"></param>
        /// <param name="timeWindow"></param>
        /// <param name="afterSLA"></param>
        [Obsolete("This is no longer a valid query.", true)]
        public QueryAllAgentsInteractionsHandled(
            int serviceID, QueryTimeWindow timeWindow, bool afterSLA)
            : base((int)StatisticsQueryVariable.QueryAllAgentsInteractionsHandled)
        {
            // Same 1/0 encoding as the two-argument obsolete overload. It is kept only so the
            // signature stays present.
            int intAfterSLA = afterSLA ? 1 : 0;
            CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryParameter.ServiceID, serviceID));
            CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryParameter.QueryTimeWindow, (object)timeWindow));
            CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryParameter.AfterSLAFlag, intAfterSLA));
        }
    }
}
