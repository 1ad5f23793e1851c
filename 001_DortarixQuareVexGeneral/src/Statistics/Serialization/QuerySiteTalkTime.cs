using System;

namespace Dortarix.QuareVex.General.Statistics.Serialization
{
	/// <summary>
	/// Harvests the QuerySiteTalkTime object, a statistics query for querying the amount of time a site (supervisor) spent talking.
	/// </summary>
    [Serializable]
    [Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
    public class QuerySiteTalkTime : StatisticsQuery
    {
		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="siteID">ID of the site to gather data for.</param>
		public QuerySiteTalkTime(int siteID) : base(Constants.StatisticsGroupID.QUERY_TYPEID_TALK_TIME)
		{			
			// This shares the talk-time group ID. SITE_ID scopes it to a site.
			CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_SITE_ID, siteID));
		}

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="siteID">ID of the site to gather data for.</param>
        /// <param name="timeWindow">Time window to gather data for.</param>
        public QuerySiteTalkTime(int siteID, QueryTimeWindow timeWindow) : base(Constants.StatisticsGroupID.QUERY_TYPEID_TALK_TIME)
        {			
			// This class has no int-minute overloads, so the window always comes as a
			// QueryTimeWindow.
			CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_SITE_ID, siteID));
			// The window is stored as given.
			CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_TIME_WINDOW_IN_MINUTES, timeWindow));
        }

		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="siteID">ID of the site to gather data for.</param>
		/// <param name="serviceTimeFormula">Either apply no time formula, or apply the 60/40 rule.</param>
		public QuerySiteTalkTime(int siteID, ServiceTimeFormula serviceTimeFormula) : base(Constants.StatisticsGroupID.QUERY_TYPEID_TALK_TIME)
		{			
			CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_SITE_ID, siteID));
			// The formula is sent as the enum's integer.
			CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_SERVICE_TIME_FORMULA, (int)serviceTimeFormula));
		}

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="siteID">ID of the site to gather data for.</param>
        /// <param name="timeWindow">Time window to gather data for.</param>
        /// <param name="serviceTimeFormula">Either apply no time formula, or apply the 60/40 rule.</param>
        public QuerySiteTalkTime(int siteID, QueryTimeWindow timeWindow, ServiceTimeFormula serviceTimeFormula) : base(Constants.StatisticsGroupID.QUERY_TYPEID_TALK_TIME)
        {			
			// The site is added first, then the window, then the formula.
			CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_SITE_ID, siteID));
			CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_TIME_WINDOW_IN_MINUTES, timeWindow));
			// The formula is added last, as in the agent and service variants.
			CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_SERVICE_TIME_FORMULA, (int)serviceTimeFormula));
        }

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="siteID">ID of the site to gather data for.</param>
        /// <param name="serviceID">ID of the service to gather data for.</param>
        /// <param name="timeWindow">Time window to gather data for.</param>
        public QuerySiteTalkTime(int siteID, int serviceID, QueryTimeWindow timeWindow)
            : base(Constants.StatisticsGroupID.QUERY_TYPEID_TALK_TIME)
        {
            // Site and service are combined as two ID filters.
            CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_SITE_ID, siteID));
            CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_SERVICE_ID, serviceID));
            // The window follows both IDs here.
            CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_TIME_WINDOW_IN_MINUTES, timeWindow));
        }

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="siteID">ID of the site to gather data for.</param>
        /// <param name="timeWindow">Time window to gather data for.</param>
        /// <param name="agentID">ID of the agent to gather data for.</param>
        public QuerySiteTalkTime(int siteID, QueryTimeWindow timeWindow, int agentID)
            : base(Constants.StatisticsGroupID.QUERY_TYPEID_TALK_TIME)
        {
            // The window parameter comes before agentID. Its criterion is also added before the
            // agent's.
            CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_SITE_ID, siteID));
            CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_TIME_WINDOW_IN_MINUTES, timeWindow));
            // The agent filter is added last. In the other constructors, the ID criteria come
            // before the window.
            CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_AGENT_ID, agentID));
        }
    }
}
