using System;

namespace Dortarix.QuareVex.General.Statistics.Serialization
{
	/// <summary>
	/// Harvests the QueryWrapUpTimeByAgent object, a statistics query for querying the amount of time a specific agent spent wrapping up.
	/// </summary>
    [Serializable]
    [Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
    public class QueryWrapUpTimeByAgent : StatisticsQuery
    {
		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="agentID">ID of the agent to gather data for.</param>
		public QueryWrapUpTimeByAgent(int agentID) : base(Constants.StatisticsGroupID.QUERY_TYPEID_WRAPUP_TIME)
		{			
			// This shares the wrap-up group ID with QueryWrapUpTime. AGENT_ID scopes it to one
			// agent.
			CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_AGENT_ID, agentID));
		}

		/// <summary>
		/// Constructor. *DO NOT USE*. Timeframes should be enums and not ints.
		/// </summary>
		/// <param name="agentID">ID of the agent to gather data for.</param>
		/// <param name="timeWindow">Window of time to gather data for (in minutes).</param>
		[Obsolete("This constructor is deprecated. Use 'QueryWrapUpTimeByAgent(int agentID, QueryTimeWindow timeWindow)' instead.", true)]
		public QueryWrapUpTimeByAgent(int agentID, int timeWindow) : base(Constants.StatisticsGroupID.QUERY_TYPEID_WRAPUP_TIME)
        {
			// The minute count becomes an NMinutes window, so 30 gives NMinutes with 30.
			QueryTimeWindow window = new QueryTimeWindow(TimeWindow.NMinutes, timeWindow);

            CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_AGENT_ID, agentID));
			// The window is passed typed as object.
			CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_TIME_WINDOW_IN_MINUTES, (object)window));
        }

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="agentID">ID of the agent to gather data for.</param>
        /// <param name="timeWindow">Time window to gather data for.</param>
        public QueryWrapUpTimeByAgent(int agentID, QueryTimeWindow timeWindow)
            : base(Constants.StatisticsGroupID.QUERY_TYPEID_WRAPUP_TIME)
        {
            // The agent is added first, then the window.
            CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_AGENT_ID, agentID));
            // The window is stored unchanged.
            CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_TIME_WINDOW_IN_MINUTES, timeWindow));
        }

		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="agentID">ID of the agent to gather data for.</param>
		/// <param name="serviceTimeFormula">Either apply no time formula, or apply the 60/40 rule.</param>
		public QueryWrapUpTimeByAgent(int agentID, ServiceTimeFormula serviceTimeFormula) : base(Constants.StatisticsGroupID.QUERY_TYPEID_WRAPUP_TIME)
		{			
			CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_AGENT_ID, agentID));
			// The formula is sent as the enum's integer.
			CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_SERVICE_TIME_FORMULA, (int)serviceTimeFormula));
		}

		/// <summary>
		/// Constructor. *DO NOT USE*. Timeframes should be enums and not ints.
		/// </summary>
		/// <param name="agentID">ID of the agent to gather data for.</param>
		/// <param name="timeWindow">Window of time to gather data for (in minutes).</param>
		/// <param name="serviceTimeFormula">Either apply no time formula, or apply the 60/40 rule.</param>
		[Obsolete("This constructor is deprecated. Use 'QueryWrapUpTimeByAgent(int agentID, QueryTimeWindow timeWindow, ServiceTimeFormula serviceTimeFormula)' instead.", true)]
		public QueryWrapUpTimeByAgent(int agentID, int timeWindow, ServiceTimeFormula serviceTimeFormula) : base(Constants.StatisticsGroupID.QUERY_TYPEID_WRAPUP_TIME)
		{
			// Calls fail at compile time because of Obsolete(..., true).
			QueryTimeWindow window = new QueryTimeWindow(TimeWindow.NMinutes, timeWindow);

			CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_AGENT_ID, agentID));
			CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_TIME_WINDOW_IN_MINUTES, (object)window));
			// The order is agent, window, formula, the same as the non-obsolete overload.
			CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_SERVICE_TIME_FORMULA, (int)serviceTimeFormula));
        }

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="agentID">ID of the agent to gather data for.</param>
        /// <param name="timeWindow">Time window to gather data for.</param>
        /// <param name="serviceTimeFormula">Either apply no time formula, or apply the 60/40 rule.</param>
        public QueryWrapUpTimeByAgent(int agentID, QueryTimeWindow timeWindow, ServiceTimeFormula serviceTimeFormula)
            : base(Constants.StatisticsGroupID.QUERY_TYPEID_WRAPUP_TIME)
        {
            // These match QueryWrapUpTime's criteria except that AGENT_ID replaces SERVICE_ID.
            CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_AGENT_ID, agentID));
            CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_TIME_WINDOW_IN_MINUTES, timeWindow));
            // The formula is added last, as an integer.
            CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_SERVICE_TIME_FORMULA, (int)serviceTimeFormula));
        }
    }
}
