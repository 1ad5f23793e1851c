using System;

namespace Dortarix.QuareVex.General.Statistics.Serialization
{
	/// <summary>
	/// Harvests the QueryTalkTimeByAgentAndService object, a statistics query for querying the amount of time a specific agent spent talking on a specific (service) contactType.
	/// </summary>
    [Serializable]
    [Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
    public class QueryTalkTimeByAgentAndService : StatisticsQuery
    {
		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="agentID">ID of the agent to gather data for.</param>
		/// <param name="serviceID">ID of the service (contactType) to gather data for.</param>
		public QueryTalkTimeByAgentAndService(int agentID, int serviceID) : base(Constants.StatisticsGroupID.QUERY_TYPEID_TALK_TIME)
		{
			// Agent and service are both sent, so the result is limited to one agent on one
			// service.
			CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_AGENT_ID, agentID));
			// The service is added after the agent. Every overload in this class keeps agent
			// first.
			CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_SERVICE_ID, serviceID));
		}

		/// <summary>
		/// Constructor. *DO NOT USE*. Timeframes should be enums and not ints.
		/// </summary>
		/// <param name="agentID">ID of the agent to gather data for.</param>
		/// <param name="serviceID">ID of the service (contactType) to gather data for.</param>
		/// <param name="timeWindow">Window of time to gather data for (in minutes).</param>
		[Obsolete("This constructor is deprecated. Use 'QueryTalkTimeByAgentAndService(int agentID, int serviceID, QueryTimeWindow timeWindow)' instead.", true)]
		public QueryTalkTimeByAgentAndService(int agentID, int serviceID, int timeWindow) : base(Constants.StatisticsGroupID.QUERY_TYPEID_TALK_TIME)
        {
			// The minute count becomes an NMinutes window, so 5 gives NMinutes with 5.
			QueryTimeWindow window = new QueryTimeWindow(TimeWindow.NMinutes, timeWindow);

            CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_AGENT_ID, agentID));
            CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_SERVICE_ID, serviceID));
			// The window is typed as object and added after both ID filters.
			CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_TIME_WINDOW_IN_MINUTES, (object)window));
        }

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="agentID">ID of the agent to gather data for.</param>
        /// <param name="serviceID">ID of the service (contactType) to gather data for.</param>
        /// <param name="timeWindow">Time window to gather data for.</param>
        public QueryTalkTimeByAgentAndService(int agentID, int serviceID, QueryTimeWindow timeWindow)
            : base(Constants.StatisticsGroupID.QUERY_TYPEID_TALK_TIME)
        {
            // The agent comes first, then the service, then the window.
            CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_AGENT_ID, agentID));
            // The service filter is combined with the agent filter in one query.
            CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_SERVICE_ID, serviceID));
            // The window is stored as passed.
            CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_TIME_WINDOW_IN_MINUTES, timeWindow));
        }

		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="agentID">ID of the agent to gather data for.</param>
		/// <param name="serviceID">ID of the service (contactType) to gather data for.</param>
		/// <param name="serviceTimeFormula">Either apply no time formula, or apply the 60/40 rule.</param>
		public QueryTalkTimeByAgentAndService(int agentID, int serviceID, ServiceTimeFormula serviceTimeFormula) : base(Constants.StatisticsGroupID.QUERY_TYPEID_TALK_TIME)
		{
			CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_AGENT_ID, agentID));
			CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_SERVICE_ID, serviceID));
			// The formula is sent as an integer. It follows both ID criteria.
			CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_SERVICE_TIME_FORMULA, (int)serviceTimeFormula));
		}

		/// <summary>
		/// Constructor. *DO NOT USE*. Timeframes should be enums and not ints.
		/// </summary>
		/// <param name="agentID">ID of the agent to gather data for.</param>
		/// <param name="serviceID">ID of the service (contactType) to gather data for.</param>
		/// <param name="timeWindow">Window of time to gather data for (in minutes).</param>
		/// <param name="serviceTimeFormula">Either apply no time formula, or apply the 60/40 rule.</param>
		[Obsolete("This constructor is deprecated. Use 'QueryTalkTimeByAgentAndService(int agentID, int serviceID, QueryTimeWindow timeWindow, ServiceTimeFormula serviceTimeFormula)' instead.", true)]
		public QueryTalkTimeByAgentAndService(int agentID, int serviceID, int timeWindow, ServiceTimeFormula serviceTimeFormula) : base(Constants.StatisticsGroupID.QUERY_TYPEID_TALK_TIME)
		{
			// This constructor is unusable because Obsolete is set to error.
			QueryTimeWindow window = new QueryTimeWindow(TimeWindow.NMinutes, timeWindow);

			CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_AGENT_ID, agentID));
			CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_SERVICE_ID, serviceID));
			CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_TIME_WINDOW_IN_MINUTES, (object)window));
			// The order is agent, service, window, formula, the same as the four-argument
			// QueryTimeWindow overload.
			CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_SERVICE_TIME_FORMULA, (int)serviceTimeFormula));
        }

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="agentID">ID of the agent to gather data for.</param>
        /// <param name="serviceID">ID of the service (contactType) to gather data for.</param>
        /// <param name="timeWindow">Time window to gather data for.</param>
        /// <param name="serviceTimeFormula">Either apply no time formula, or apply the 60/40 rule.</param>
        public QueryTalkTimeByAgentAndService(int agentID, int serviceID, QueryTimeWindow timeWindow,
            ServiceTimeFormula serviceTimeFormula)
            : base(Constants.StatisticsGroupID.QUERY_TYPEID_TALK_TIME)
        {
            // This uses the talk-time group ID. It differs from QueryTalkTimeByAgent only by the
            // extra SERVICE_ID criterion.
            CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_AGENT_ID, agentID));
            CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_SERVICE_ID, serviceID));
            // The window is added third, after both IDs.
            CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_TIME_WINDOW_IN_MINUTES,
                timeWindow));
            // The formula is added last, as its integer value.
            CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_SERVICE_TIME_FORMULA,
                (int)serviceTimeFormula));
        }
    }
}
