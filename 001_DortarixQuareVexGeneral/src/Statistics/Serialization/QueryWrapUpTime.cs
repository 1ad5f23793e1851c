using System;

namespace Dortarix.QuareVex.General.Statistics.Serialization
{
	/// <summary>
	/// Harvests the QueryWrapUpTime object, a statistics query for querying the amount of time agents spent wrapping up.
	/// </summary>
    [Serializable]
    [Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
    public class QueryWrapUpTime : StatisticsQuery
    {
		/// <summary>
		/// Constructor.
		/// </summary>
		public QueryWrapUpTime() : base(Constants.StatisticsGroupID.QUERY_TYPEID_WRAPUP_TIME)
		{
		}

		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="serviceID">ID of the service (contactType) to gather data for.</param>
		public QueryWrapUpTime(int serviceID) : base(Constants.StatisticsGroupID.QUERY_TYPEID_WRAPUP_TIME)
		{			
			// Only the service filter is added. The parameterless constructor adds none.
			CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_SERVICE_ID, serviceID));
		}

		/// <summary>
		/// Constructor. *DO NOT USE*. Timeframes should be enums and not ints.
		/// </summary>
		/// <param name="serviceID">ID of the service (contactType) to gather data for.</param>
		/// <param name="timeWindow">Window of time to gather data for (in minutes).</param>
		[Obsolete("This constructor is deprecated. Use 'QueryWrapUpTime(int serviceID, QueryTimeWindow timeWindow)' instead.", true)]
		public QueryWrapUpTime(int serviceID, int timeWindow) : base(Constants.StatisticsGroupID.QUERY_TYPEID_WRAPUP_TIME)
        {
			// Minutes become an NMinutes window, so 15 gives NMinutes with 15.
			QueryTimeWindow window = new QueryTimeWindow(TimeWindow.NMinutes, timeWindow);

			CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_SERVICE_ID, serviceID));
			// The window is passed as object under the time-window key.
			CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_TIME_WINDOW_IN_MINUTES, (object)window));
        }

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="serviceID">ID of the service (contactType) to gather data for.</param>
        /// <param name="timeWindow">Time window to gather data for.</param>
        public QueryWrapUpTime(int serviceID, QueryTimeWindow timeWindow)
            : base(Constants.StatisticsGroupID.QUERY_TYPEID_WRAPUP_TIME)
        {
            // The service is added first, then the window.
            CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_SERVICE_ID, serviceID));
            // The window is stored as passed.
            CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_TIME_WINDOW_IN_MINUTES, timeWindow));
        }

		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="serviceID">ID of the service (contactType) to gather data for.</param>
		/// <param name="serviceTimeFormula">Either apply no time formula, or apply the 60/40 rule.</param>
		public QueryWrapUpTime(int serviceID, ServiceTimeFormula serviceTimeFormula) : base(Constants.StatisticsGroupID.QUERY_TYPEID_WRAPUP_TIME)
		{			
			CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_SERVICE_ID, serviceID));
			// The formula is sent as its integer value.
			CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_SERVICE_TIME_FORMULA, (int)serviceTimeFormula));
		}

		/// <summary>
		/// Constructor. *DO NOT USE*. Timeframes should be enums and not ints.
		/// </summary>
		/// <param name="serviceID">ID of the service (contactType) to gather data for.</param>
		/// <param name="timeWindow">Window of time to gather data for (in minutes).</param>
		/// <param name="serviceTimeFormula">Either apply no time formula, or apply the 60/40 rule.</param>
		[Obsolete("This constructor is deprecated. Use 'QueryWrapUpTime(int serviceID, QueryTimeWindow timeWindow, ServiceTimeFormula serviceTimeFormula)' instead.", true)]
		public QueryWrapUpTime(int serviceID, int timeWindow, ServiceTimeFormula serviceTimeFormula) : base(Constants.StatisticsGroupID.QUERY_TYPEID_WRAPUP_TIME)
		{
			// This constructor is unusable because Obsolete is set to error.
			QueryTimeWindow window = new QueryTimeWindow(TimeWindow.NMinutes, timeWindow);

			CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_SERVICE_ID, serviceID));
			CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_TIME_WINDOW_IN_MINUTES, (object)window));
			// The order is service, window, formula, matching the QueryTimeWindow overload.
			CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_SERVICE_TIME_FORMULA, (int)serviceTimeFormula));
        }

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="serviceID">ID of the service (contactType) to gather data for.</param>
        /// <param name="timeWindow">Time window to gather data for.</param>
        /// <param name="serviceTimeFormula">Either apply no time formula, or apply the 60/40 rule.</param>
        public QueryWrapUpTime(int serviceID, QueryTimeWindow timeWindow, ServiceTimeFormula serviceTimeFormula)
            : base(Constants.StatisticsGroupID.QUERY_TYPEID_WRAPUP_TIME)
        {
            // This uses the wrap-up group ID. Only the criteria distinguish the constructors.
            CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_SERVICE_ID, serviceID));
            CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_TIME_WINDOW_IN_MINUTES, timeWindow));
            // The formula goes over as an integer.
            CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_SERVICE_TIME_FORMULA, (int)serviceTimeFormula));
        }
    }
}
