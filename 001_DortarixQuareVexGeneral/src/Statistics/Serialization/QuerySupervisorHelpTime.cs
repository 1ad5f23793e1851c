using System;

namespace Dortarix.QuareVex.General.Statistics.Serialization
{
	/// <summary>
	/// Harvests the QuerySupervisorHelpTime object, a statistics query for querying the amount of time agents spent sending help requests.
	/// </summary>
    [Serializable]
    [Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
    public class QuerySupervisorHelpTime : StatisticsQuery
    {
		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="serviceID">ID of the service (contactType) to gather data for.</param>
		public QuerySupervisorHelpTime(int serviceID) : base(Constants.StatisticsGroupID.QUERY_TYPEID_SUPERVISOR_HELP_TIME)
		{			
			// Only the service filter is sent. No time window or formula criterion is added, so
			// whatever the service does when those are absent applies.
			CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_SERVICE_ID, serviceID));
		}

		/// <summary>
		/// Constructor. *DO NOT USE*. Timeframes should be enums and not ints.
		/// </summary>
		/// <param name="serviceID">ID of the service (contactType) to gather data for.</param>
		/// <param name="timeWindow">Window of time to gather data for (in minutes).</param>
		[Obsolete("This constructor is deprecated. Use 'QuerySupervisorHelpTime(int serviceID, QueryTimeWindow timeWindow)' instead.", true)]
		public QuerySupervisorHelpTime(int serviceID, int timeWindow) : base(Constants.StatisticsGroupID.QUERY_TYPEID_SUPERVISOR_HELP_TIME)
        {
			// The bare minute count is wrapped as an NMinutes window, so 15 becomes NMinutes with
			// 15. The service then receives the same criterion type as from the QueryTimeWindow
			// overload.
			QueryTimeWindow window = new QueryTimeWindow(TimeWindow.NMinutes, timeWindow);

			CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_SERVICE_ID, serviceID));
			// The cast to object makes the window the criterion's value as an object, rather than
			// leaving overload resolution to pick by QueryTimeWindow.
			CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_TIME_WINDOW_IN_MINUTES, (object)window));
        }

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="serviceID">ID of the service (contactType) to gather data for.</param>
        /// <param name="timeWindow">Time window to gather data for.</param>
        public QuerySupervisorHelpTime(int serviceID, QueryTimeWindow timeWindow) : base(Constants.StatisticsGroupID.QUERY_TYPEID_SUPERVISOR_HELP_TIME)
        {
            // The service ID goes in first, then the window. Every overload in this class keeps
            // that order.
            CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_SERVICE_ID, serviceID));
            // The caller's window is stored as given, with no check for null.
            CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_TIME_WINDOW_IN_MINUTES, timeWindow));
        }

		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="serviceID">ID of the service (contactType) to gather data for.</param>
		/// <param name="serviceTimeFormula">Either apply no time formula, or apply the 60/40 rule.</param>
		public QuerySupervisorHelpTime(int serviceID, ServiceTimeFormula serviceTimeFormula) : base(Constants.StatisticsGroupID.QUERY_TYPEID_SUPERVISOR_HELP_TIME)
		{			
			CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_SERVICE_ID, serviceID));
			// The formula is sent as its underlying integer. Renumbering ServiceTimeFormula
			// members would change what the service receives.
			CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_SERVICE_TIME_FORMULA, (int)serviceTimeFormula));
		}

		/// <summary>
		/// Constructor. *DO NOT USE*. Timeframes should be enums and not ints.
		/// </summary>
		/// <param name="serviceID">ID of the service (contactType) to gather data for.</param>
		/// <param name="timeWindow">Window of time to gather data for (in minutes).</param>
		/// <param name="serviceTimeFormula">Either apply no time formula, or apply the 60/40 rule.</param>
		[Obsolete("This constructor is deprecated. Use 'QuerySupervisorHelpTime(int serviceID, QueryTimeWindow timeWindow, ServiceTimeFormula serviceTimeFormula)' instead.", true)]
		public QuerySupervisorHelpTime(int serviceID, int timeWindow, ServiceTimeFormula serviceTimeFormula) : base(Constants.StatisticsGroupID.QUERY_TYPEID_SUPERVISOR_HELP_TIME)
		{
			// Because this constructor is marked Obsolete with error set to true, any call to it
			// fails to compile. The wrapping is kept only for the signature.
			QueryTimeWindow window = new QueryTimeWindow(TimeWindow.NMinutes, timeWindow);

			CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_SERVICE_ID, serviceID));
			CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_TIME_WINDOW_IN_MINUTES, (object)window));
			// The formula is added last, after service and window, matching the non-obsolete
			// three-argument overload.
			CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_SERVICE_TIME_FORMULA, (int)serviceTimeFormula));
        }

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="serviceID">ID of the service (contactType) to gather data for.</param>
        /// <param name="timeWindow">Time window to gather data for.</param>
        /// <param name="serviceTimeFormula">Either apply no time formula, or apply the 60/40 rule.</param>
        public QuerySupervisorHelpTime(int serviceID, QueryTimeWindow timeWindow, ServiceTimeFormula serviceTimeFormula)
            : base(Constants.StatisticsGroupID.QUERY_TYPEID_SUPERVISOR_HELP_TIME)
        {
            // This uses the same group ID as every other constructor here. Only the criteria list
            // tells the queries apart.
            CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_SERVICE_ID, serviceID));
            CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_TIME_WINDOW_IN_MINUTES, timeWindow));
            // The enum is cast to int, so the value on the wire is a number and not a name.
            CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_SERVICE_TIME_FORMULA, (int)serviceTimeFormula));
        }
    }
}
