using System;

namespace Dortarix.QuareVex.General.Statistics.Serialization
{
	/// <summary>
	/// Harvests the QuerySiteSupervisorHelpTime object, a statistics query for querying the amount of time a site (supervisor) spent sending help requests.
	/// </summary>
    [Serializable]
    [Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
    public class QuerySiteSupervisorHelpTime : StatisticsQuery
    {
        /// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="siteID">ID of the site to gather data for.</param>
		public QuerySiteSupervisorHelpTime(int siteID) : base(Constants.StatisticsGroupID.QUERY_TYPEID_SUPERVISOR_HELP_TIME)
		{
			// This query has the same group ID as the service and agent help-time queries. The
			// SITE_ID criterion is what scopes it to a site.
			CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_SITE_ID, siteID));
		}

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="siteID">ID of the site to gather data for.</param>
        /// <param name="timeWindow">Time window to gather data for.</param>
        public QuerySiteSupervisorHelpTime(int siteID, QueryTimeWindow timeWindow)
            : base(Constants.StatisticsGroupID.QUERY_TYPEID_SUPERVISOR_HELP_TIME)
        {
            // This class has no int-minute overloads. A window must always be given as a
            // QueryTimeWindow.
            CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_SITE_ID, siteID));
            // The window is stored as passed, without a null check.
            CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_TIME_WINDOW_IN_MINUTES, timeWindow));
        }

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="siteID">ID of the site to gather data for.</param>
        /// <param name="serviceID">ID of the service to gather data for.</param>
        /// <param name="timeWindow">Time window to gather data for.</param>
        public QuerySiteSupervisorHelpTime(int siteID, int serviceID, QueryTimeWindow timeWindow)
            : base(Constants.StatisticsGroupID.QUERY_TYPEID_SUPERVISOR_HELP_TIME)
        {
            // Site and service are both added, so the query carries two ID filters plus the
            // window.
            CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_SITE_ID, siteID));
            // The service ID is a second filter alongside the site. Both go to the service
            // together.
            CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_SERVICE_ID, serviceID));
            CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_TIME_WINDOW_IN_MINUTES, timeWindow));
        }

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="siteID">ID of the site to gather data for.</param>
        /// <param name="timeWindow">Time window to gather data for.</param>
        /// <param name="agentID">ID of the agent to gather data for.</param>
        public QuerySiteSupervisorHelpTime(int siteID, QueryTimeWindow timeWindow, int agentID)
            : base(Constants.StatisticsGroupID.QUERY_TYPEID_SUPERVISOR_HELP_TIME)
        {
            // The window comes before the agent in the parameters here, and the criteria follow
            // that same order.
            CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_SITE_ID, siteID));
            CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_TIME_WINDOW_IN_MINUTES, timeWindow));
			// The agent filter is added last, after the window, unlike the service variant where
			// the ID precedes the window.
			CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_AGENT_ID, agentID));
        }
    }
}
