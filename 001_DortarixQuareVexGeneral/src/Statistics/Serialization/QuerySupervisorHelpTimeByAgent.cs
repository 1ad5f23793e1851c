using System;

namespace Dortarix.QuareVex.General.Statistics.Serialization
{
	/// <summary>
	/// Harvests the QuerySupervisorHelpTimeByAgent object, a statistics query for querying the amount of time a specific agent spent sending help requests.
	/// </summary>
    [Serializable]
    [Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
    public class QuerySupervisorHelpTimeByAgent : StatisticsQuery
    {
		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="agentID">ID of the agent to gather data for.</param>
		public QuerySupervisorHelpTimeByAgent(int agentID) : base(Constants.StatisticsGroupID.QUERY_TYPEID_SUPERVISOR_HELP_TIME)
		{			
			// This class shares QUERY_TYPEID_SUPERVISOR_HELP_TIME with the service-based query.
			// Only the AGENT_ID criterion makes it per agent.
			CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_AGENT_ID, agentID));
		}

		/// <summary>
		/// Constructor. *DO NOT USE*. Timeframes should be enums and not ints.
		/// </summary>
		/// <param name="agentID">ID of the agent to gather data for.</param>
		/// <param name="timeWindow">Window of time to gather data for (in minutes).</param>
		[Obsolete("This constructor is deprecated. Use 'QuerySupervisorHelpTimeByAgent(int agentID, QueryTimeWindow timeWindow)' instead.", true)]
		public QuerySupervisorHelpTimeByAgent(int agentID, int timeWindow) : base(Constants.StatisticsGroupID.QUERY_TYPEID_SUPERVISOR_HELP_TIME)
        {
			// The minute count becomes an NMinutes window, so 30 gives NMinutes with 30. It uses
			// the same criterion key as the QueryTimeWindow overload.
			QueryTimeWindow window = new QueryTimeWindow(TimeWindow.NMinutes, timeWindow);

            CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_AGENT_ID, agentID));
			// The window is passed typed as object, as in the other int-window constructors.
			CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_TIME_WINDOW_IN_MINUTES, (object)window));
        }

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="agentID">ID of the agent to gather data for.</param>
        /// <param name="timeWindow">Time window to gather data for.</param>
        public QuerySupervisorHelpTimeByAgent(int agentID, QueryTimeWindow timeWindow) : base(Constants.StatisticsGroupID.QUERY_TYPEID_SUPERVISOR_HELP_TIME)
        {
            // The agent filter is added before the window, the same order as the service-based
            // query uses.
            CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_AGENT_ID, agentID));
            // The window instance is stored by reference as the caller passed it.
            CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_TIME_WINDOW_IN_MINUTES, timeWindow));
        }

		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="agentID">ID of the agent to gather data for.</param>
		/// <param name="serviceTimeFormula">Either apply no time formula, or apply the 60/40 rule.</param>
		public QuerySupervisorHelpTimeByAgent(int agentID, ServiceTimeFormula serviceTimeFormula) : base(Constants.StatisticsGroupID.QUERY_TYPEID_SUPERVISOR_HELP_TIME)
		{			
			CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_AGENT_ID, agentID));
			// The formula is stored as the enum's integer value. Changing enum numbering changes
			// the query.
			CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_SERVICE_TIME_FORMULA, (int)serviceTimeFormula));
		}

		/// <summary>
		/// Constructor. *DO NOT USE*. Timeframes should be enums and not ints.
		/// </summary>
		/// <param name="agentID">ID of the agent to gather data for.</param>
		/// <param name="timeWindow">Window of time to gather data for (in minutes).</param>
		/// <param name="serviceTimeFormula">Either apply no time formula, or apply the 60/40 rule.</param>
		[Obsolete("This constructor is deprecated. Use 'QuerySupervisorHelpTimeByAgent(int agentID, QueryTimeWindow timeWindow, ServiceTimeFormula serviceTimeFormula)' instead.", true)]
		public QuerySupervisorHelpTimeByAgent(int agentID, int timeWindow, ServiceTimeFormula serviceTimeFormula) : base(Constants.StatisticsGroupID.QUERY_TYPEID_SUPERVISOR_HELP_TIME)
		{
			// Any use of this constructor is a compile error because of Obsolete(..., true).
			QueryTimeWindow window = new QueryTimeWindow(TimeWindow.NMinutes, timeWindow);

			CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_AGENT_ID, agentID));
			CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_TIME_WINDOW_IN_MINUTES, (object)window));
			// The order is agent, then window, then formula, mirroring the QueryTimeWindow
			// overload.
			CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_SERVICE_TIME_FORMULA, (int)serviceTimeFormula));
        }

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="agentID">ID of the agent to gather data for.</param>
        /// <param name="timeWindow">Time window to gather data for.</param>
        /// <param name="serviceTimeFormula">Either apply no time formula, or apply the 60/40 rule.</param>
        public QuerySupervisorHelpTimeByAgent(int agentID, QueryTimeWindow timeWindow, ServiceTimeFormula serviceTimeFormula)
            : base(Constants.StatisticsGroupID.QUERY_TYPEID_SUPERVISOR_HELP_TIME)
        {
            // The criteria differ from the service query only in using AGENT_ID in place of
            // SERVICE_ID.
            CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_AGENT_ID, agentID));
            CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_TIME_WINDOW_IN_MINUTES, timeWindow));
            // The formula is sent as an integer.
            CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_SERVICE_TIME_FORMULA, (int)serviceTimeFormula));
        }
    }
}
