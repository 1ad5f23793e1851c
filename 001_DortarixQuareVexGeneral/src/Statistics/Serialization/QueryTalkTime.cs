using System;

namespace Dortarix.QuareVex.General.Statistics.Serialization
{
	/// <summary>
	/// Harvests the QueryTalkTime object, a statistics query for querying the amount of time agents spent talking.
	/// </summary>
    [Serializable]
    [Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
    public class QueryTalkTime : StatisticsQuery
    {
		/// <summary>
		/// Constructor.
		/// </summary>
		public QueryTalkTime() : base(Constants.StatisticsGroupID.QUERY_TYPEID_TALK_TIME)
		{
		}

		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="serviceID">ID of the service (contactType) to gather data for.</param>
		public QueryTalkTime(int serviceID) : base(Constants.StatisticsGroupID.QUERY_TYPEID_TALK_TIME)
		{
			// Only the service filter is added. The parameterless constructor adds no criteria at
			// all.
			CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_SERVICE_ID, serviceID));
		}

		/// <summary>
		/// Constructor. *DO NOT USE*. Timeframes should be enums and not ints.
		/// </summary>
		/// <param name="serviceID">ID of the service (contactType) to gather data for.</param>
		/// <param name="timeWindow">Window of time to gather data for (in minutes).</param>
		[Obsolete("This constructor is deprecated. Use 'QueryTalkTime(int serviceID, QueryTimeWindow timeWindow)' instead.", true)]
		public QueryTalkTime(int serviceID, int timeWindow)
			: 
            base(Constants.StatisticsGroupID.QUERY_TYPEID_TALK_TIME)
        {
			// The minute count is wrapped as an NMinutes window, so 60 becomes NMinutes with 60.
			QueryTimeWindow window = new QueryTimeWindow(TimeWindow.NMinutes, timeWindow);

			CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_SERVICE_ID, serviceID));
			// The window is passed typed as object under the same TIME_WINDOW key the enum
			// overload uses.
			CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_TIME_WINDOW_IN_MINUTES, (object)window));
        }

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="serviceID">ID of the service (contactType) to gather data for.</param>
        /// <param name="timeWindow">Time window to gather data for.</param>
        public QueryTalkTime(int serviceID, QueryTimeWindow timeWindow)
            : base(Constants.StatisticsGroupID.QUERY_TYPEID_TALK_TIME)
        {
            // The service is added first, then the window.
            CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_SERVICE_ID, serviceID));
            // The window is stored as given by the caller.
            CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_TIME_WINDOW_IN_MINUTES, timeWindow));
        }

		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="serviceID">ID of the service (contactType) to gather data for.</param>
		/// <param name="serviceTimeFormula">Either apply no time formula, or apply the 60/40 rule.</param>
		public QueryTalkTime(int serviceID, ServiceTimeFormula serviceTimeFormula)
			: 
            base(Constants.StatisticsGroupID.QUERY_TYPEID_TALK_TIME)
        {
			CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_SERVICE_ID, serviceID));
			// The formula is sent as the enum's integer. Reordering enum members alters the
			// request.
			CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_SERVICE_TIME_FORMULA, (int)serviceTimeFormula));
		}

		/// <summary>
		/// Constructor. *DO NOT USE*. Timeframes should be enums and not ints.
		/// </summary>
		/// <param name="serviceID">ID of the service (contactType) to gather data for.</param>
		/// <param name="timeWindow">Window of time to gather data for (in minutes).</param>
		/// <param name="serviceTimeFormula">Either apply no time formula, or apply the 60/40 rule.</param>
		[Obsolete("This constructor is deprecated. Use 'QueryTalkTime(int serviceID, QueryTimeWindow timeWindow, ServiceTimeFormula serviceTimeFormula)' instead.", true)]
		public QueryTalkTime(int serviceID, int timeWindow, ServiceTimeFormula serviceTimeFormula)
			: 
            base(Constants.StatisticsGroupID.QUERY_TYPEID_TALK_TIME)
        {
			// This constructor can't be called, because Obsolete is set to error.
			QueryTimeWindow window = new QueryTimeWindow(TimeWindow.NMinutes, timeWindow);

			CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_SERVICE_ID, serviceID));
			CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_TIME_WINDOW_IN_MINUTES, (object)window));
			// The order is service, window, formula, the same as the QueryTimeWindow overload.
			CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_SERVICE_TIME_FORMULA, (int)serviceTimeFormula));
		}

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="serviceID">ID of the service (contactType) to gather data for.</param>
        /// <param name="timeWindow">Time window to gather data for.</param>
        /// <param name="serviceTimeFormula">Either apply no time formula, or apply the 60/40 rule.</param>
        public QueryTalkTime(int serviceID, QueryTimeWindow timeWindow, ServiceTimeFormula serviceTimeFormula)
            : base(Constants.StatisticsGroupID.QUERY_TYPEID_TALK_TIME)
        {
            // All constructors use QUERY_TYPEID_TALK_TIME. They differ only in which criteria are
            // added.
            CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_SERVICE_ID, serviceID));
            CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_TIME_WINDOW_IN_MINUTES, timeWindow));
            // The formula goes over as an integer.
            CriteriaList.Add(new StatisticsQueryCriteria(Constants.StatisticsGroupID.PARAM_TYPEID_SERVICE_TIME_FORMULA, (int)serviceTimeFormula));
        }
    }
}
