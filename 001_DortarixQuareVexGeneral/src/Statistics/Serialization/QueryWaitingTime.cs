using System;

namespace Dortarix.QuareVex.General.Statistics.Serialization
{
	/// <summary>
	/// Harvests the QueryWaitingTime object, a statistics query for querying the amount of time agents spent waiting.
	/// </summary>
    [Serializable]
    [Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
    public class QueryWaitingTime : StatisticsQuery
    {
		/// <summary>
		/// Constructor.
		/// </summary>
		public QueryWaitingTime() : base(Constants.StatisticsGroupID.QUERY_TYPEID_WAITING_TIME)
		{
		}

		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="serviceID">ID of the service (contactType) to gather data for.</param>
		public QueryWaitingTime(int serviceID) : base(Constants.StatisticsGroupID.QUERY_TYPEID_WAITING_TIME)
		{
			// Only the service filter is added. The parameterless constructor sends no criteria.
			CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_SERVICE_ID, serviceID));
		}

		/// <summary>
		/// Constructor. *DO NOT USE*. Timeframes should be enums and not ints.
		/// </summary>
		/// <param name="serviceID">ID of the service (contactType) to gather data for.</param>
		/// <param name="timeWindow">Window of time to gather data for (in minutes).</param>
		[Obsolete("This constructor is deprecated. Use 'QueryWaitingTime(int serviceID, QueryTimeWindow timeWindow)' instead.", true)]
		public QueryWaitingTime(int serviceID, int timeWindow) : base(Constants.StatisticsGroupID.QUERY_TYPEID_WAITING_TIME)
        {
			// Minutes become an NMinutes window, so 20 gives NMinutes with 20.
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
        public QueryWaitingTime(int serviceID, QueryTimeWindow timeWindow) : base(Constants.StatisticsGroupID.QUERY_TYPEID_WAITING_TIME)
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
		public QueryWaitingTime(int serviceID, ServiceTimeFormula serviceTimeFormula) : base(Constants.StatisticsGroupID.QUERY_TYPEID_WAITING_TIME)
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
		[Obsolete("This constructor is deprecated. Use 'QueryWaitingTime(int serviceID, QueryTimeWindow timeWindow, ServiceTimeFormula serviceTimeFormula)' instead.", true)]
		public QueryWaitingTime(int serviceID, int timeWindow, ServiceTimeFormula serviceTimeFormula) : base(Constants.StatisticsGroupID.QUERY_TYPEID_WAITING_TIME)
		{
			// This constructor can't be called, because Obsolete is set to error.
			QueryTimeWindow window = new QueryTimeWindow(TimeWindow.NMinutes, timeWindow);

			CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_SERVICE_ID, serviceID));
			// In this class the formula criterion is added before the window. This is the reverse
			// of the talk and wrap-up queries.
			CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_SERVICE_TIME_FORMULA, (int)serviceTimeFormula));
			// The window is added last, typed as object.
			CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_TIME_WINDOW_IN_MINUTES, (object)window));
        }
        
        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="serviceID">ID of the service (contactType) to gather data for.</param>
        /// <param name="timeWindow">Time window to gather data for.</param>
        /// <param name="serviceTimeFormula">Either apply no time formula, or apply the 60/40 rule.</param>
        public QueryWaitingTime(int serviceID, QueryTimeWindow timeWindow, ServiceTimeFormula serviceTimeFormula)
            : base(Constants.StatisticsGroupID.QUERY_TYPEID_WAITING_TIME)
        {
            // This uses the waiting-time group ID. The order here is service, formula, window.
            CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_SERVICE_ID, serviceID));
            // The formula goes over as an integer, ahead of the window in this class.
            CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_SERVICE_TIME_FORMULA, (int)serviceTimeFormula));
            // The window comes last, matching the obsolete int overload above.
            CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_TIME_WINDOW_IN_MINUTES, timeWindow));
        }
    }
}
