using System;

namespace Dortarix.QuareVex.General.Statistics.Serialization
{
	/// <summary>
	/// Harvests the QueryWaitingTimeByAgent object, a statistics query for querying the amount of time a specific agent spent waiting.
	/// </summary>
    [Serializable]
    [Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
    public class QueryWaitingTimeByAgent : StatisticsQuery
    {
		/// <summary>
		/// Constructor.
		/// </summary>
		public QueryWaitingTimeByAgent() : base(Constants.StatisticsGroupID.QUERY_TYPEID_WAITING_TIME)
		{
		}

		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="agentID">ID of the agent to gather data for.</param>
		public QueryWaitingTimeByAgent(int agentID) : base(Constants.StatisticsGroupID.QUERY_TYPEID_WAITING_TIME)
		{			
			// This shares the waiting-time group ID. AGENT_ID makes it per agent, and the
			// parameterless constructor sends no filter.
			CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_AGENT_ID, agentID));
		}

		/// <summary>
		/// Constructor. *DO NOT USE*. Timeframes should be enums and not ints.
		/// </summary>
		/// <param name="agentID">ID of the agent to gather data for.</param>
		/// <param name="timeWindow">Window of time to gather data for (in minutes).</param>
		[Obsolete("This constructor is deprecated. Use 'QueryWaitingTimeByAgent(int agentID, QueryTimeWindow timeWindow)' instead.", true)]
		public QueryWaitingTimeByAgent(int agentID, int timeWindow) : base(Constants.StatisticsGroupID.QUERY_TYPEID_WAITING_TIME)
        {
			// The minute count is wrapped as NMinutes, so 45 gives NMinutes with 45.
			QueryTimeWindow window = new QueryTimeWindow(TimeWindow.NMinutes, timeWindow);

            CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_AGENT_ID, agentID));
			// The window is passed as object under the shared key.
			CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_TIME_WINDOW_IN_MINUTES, (object)window));
        }
        
        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="agentID">ID of the agent to gather data for.</param>
        /// <param name="timeWindow">Time window to gather data for.</param>
        public QueryWaitingTimeByAgent(int agentID, QueryTimeWindow timeWindow) : base(Constants.StatisticsGroupID.QUERY_TYPEID_WAITING_TIME)
        {
            // The agent is added first, then the window.
            CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_AGENT_ID, agentID));
            // The window is stored as given.
            CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_TIME_WINDOW_IN_MINUTES, timeWindow));
        }

		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="agentID">ID of the agent to gather data for.</param>
		/// <param name="serviceTimeFormula">Either apply no time formula, or apply the 60/40 rule.</param>
		public QueryWaitingTimeByAgent(int agentID, ServiceTimeFormula serviceTimeFormula) : base(Constants.StatisticsGroupID.QUERY_TYPEID_WAITING_TIME)
		{			
			CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_AGENT_ID, agentID));
			// The formula is stored as the enum's integer.
			CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_SERVICE_TIME_FORMULA, (int)serviceTimeFormula));
		}

		/// <summary>
		/// Constructor. *DO NOT USE*. Timeframes should be enums and not ints.
		/// </summary>
		/// <param name="agentID">ID of the agent to gather data for.</param>
		/// <param name="timeWindow">Window of time to gather data for (in minutes).</param>
		/// <param name="serviceTimeFormula">Either apply no time formula, or apply the 60/40 rule.</param>
		[Obsolete("This constructor is deprecated. Use 'QueryWaitingTimeByAgent(int agentID, QueryTimeWindow timeWindow, ServiceTimeFormula serviceTimeFormula)' instead.", true)]
		public QueryWaitingTimeByAgent(int agentID, int timeWindow, ServiceTimeFormula serviceTimeFormula) : base(Constants.StatisticsGroupID.QUERY_TYPEID_WAITING_TIME)
		{
			// Calls fail to compile because of Obsolete(..., true).
			QueryTimeWindow window = new QueryTimeWindow(TimeWindow.NMinutes, timeWindow);

			CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_AGENT_ID, agentID));
			// As in QueryWaitingTime, the formula is added before the window.
			CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_SERVICE_TIME_FORMULA, (int)serviceTimeFormula));
			// The window is added last, typed as object.
			CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_TIME_WINDOW_IN_MINUTES, (object)window));
        }

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="agentID">ID of the agent to gather data for.</param>
        /// <param name="timeWindow">Time window to gather data for.</param>
        /// <param name="serviceTimeFormula">Either apply no time formula, or apply the 60/40 rule.</param>
        public QueryWaitingTimeByAgent(int agentID, QueryTimeWindow timeWindow, ServiceTimeFormula serviceTimeFormula)
            : base(Constants.StatisticsGroupID.QUERY_TYPEID_WAITING_TIME)
        {
            // The order is agent, formula, window, consistent with QueryWaitingTime.
            CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_AGENT_ID, agentID));
            // The formula is sent as an integer, before the window.
            CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_SERVICE_TIME_FORMULA, (int)serviceTimeFormula));
            // The window comes last.
            CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_TIME_WINDOW_IN_MINUTES, timeWindow));
        }
    }
}
