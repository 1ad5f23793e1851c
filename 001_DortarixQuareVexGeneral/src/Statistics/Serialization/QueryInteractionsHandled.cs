namespace Dortarix.QuareVex.General.Statistics.Serialization
{
	using System; 

	/// <summary>
	/// Represents queries to the Statistics service of type interaction handled.
	/// </summary>
	[Serializable]
	[Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
	public class QueryInteractionsHandled : StatisticsQuery
	{
		/// <summary>
		/// Creates an instance of QueryInteractionsHandled.
		/// </summary>
		public QueryInteractionsHandled():base(9)
		{
		}

		/// <summary>
		/// Creates an instance of QueryInteractionsHandled with specific service ID.
		/// </summary>
		/// <param name="serviceID">Service ID.</param>
		public QueryInteractionsHandled(int serviceID):base(9)
		{
			// The service is the only criterion under query type 9.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_SERVICE, serviceID));
		}

		/// <summary>
		/// Creates an instance of QueryInteractionsHandled with a specific service ID and time window.
		/// Note: The timeWindow argument is assumed to be minutes.
		/// </summary>
		/// <param name="serviceID">Service ID.</param>
		/// <param name="timeWindow">Number of minutes to query.</param>
		[Obsolete("This constructor is deprecated. Use 'QueryInteractionsHandled(int serviceID, QueryTimeWindow timeWindow)' instead.", true)]
		public QueryInteractionsHandled(int serviceID, int timeWindow):base(9)
		{
			// The integer is taken as minutes, so 15 becomes an NMinutes window of 15.
			QueryTimeWindow queryTimeWindow = new QueryTimeWindow(TimeWindow.NMinutes, timeWindow);

			// The service is added first, then the window.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_SERVICE, serviceID)); 
			// This adds the wrapped window rather than the integer.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_TIMEWINDOW, queryTimeWindow)); 
		}

		/// <summary>
		/// Creates an instance of QueryInteractionsHandled with a specific service ID and time window.
		/// </summary>
		/// <param name="serviceID">Service ID.</param>
		/// <param name="timeWindow">Time window with which to query.</param>
		public QueryInteractionsHandled(int serviceID, QueryTimeWindow timeWindow):base(9)
		{
			// The service is added first, then the window.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_SERVICE, serviceID)); 
			// The caller's window is added as given.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_TIMEWINDOW, timeWindow)); 
		}

		/// <summary>
		/// Creates an instance of QueryInteractionsHandled with a specific service ID and a minimum and maximum alerting seconds.
		/// </summary>
		/// <param name="serviceID">Service ID.</param>
		/// <param name="minAlertingSecs">Minimum number of alerting seconds to include in the query.</param>
		/// <param name="maxAlertingSecs">Maximum number of alerting seconds to include in the query.</param>
		public QueryInteractionsHandled(int serviceID, int minAlertingSecs, int maxAlertingSecs):base(9)
		{
			// The service comes first, followed by the alerting range with no time window.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_SERVICE, serviceID)); 
			// The minimum is added before the maximum; nothing here checks that the minimum is not
			// above the maximum.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_MIN_ALERTING_SECS, minAlertingSecs)); 
			// The maximum alerting seconds are added last and passed on as given.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_MAX_ALERTING_SECS, maxAlertingSecs)); 
		}

		/// <summary>
		/// Creates an instance of QueryInteractionsHandled with a specific service ID and with a filter on interactions
		/// handled after the service agreement level.
		/// </summary>
		/// <param name="serviceID">Service ID.</param>
		/// <param name="afterSLA">Used to filter interactions handled after the service
		/// agreement level.  <see langword="true"/> if handled interactions for the service
		/// after the service's "Agreement Level". <see langword="false"/> if handled interactions
		/// for the service before and after the service's "Agreement Level".</param>
		public QueryInteractionsHandled(int serviceID, bool afterSLA):base(9)
		{
			// true becomes 1 (after the agreement level only) and false becomes 0.
			int filter = (afterSLA?1:0);

			// The service comes first, then the handled SLA filter.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_SERVICE, serviceID));
			// This is the handled-specific SLA criterion, distinct from the abandoned one.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_INTX_HANDLED_SLA, filter));
		}

		/// <summary>
		/// Creates an instance of QueryInteractionsHandled with a specific service ID, time window, and with a filter on interactions
		/// handled after the service agreement level.
		/// </summary>
		/// <param name="serviceID">Service ID.</param>
		/// <param name="timeWindow">Number of minutes to query.</param>
		/// <param name="afterSLA">Used to filter interactions handled after the service
		/// agreement level.  <see langword="true"/> if handled interactions for the service
		/// after the service's "Agreement Level". <see langword="false"/> if handled interactions
		/// for the service before and after the service's "Agreement Level".</param>
		[Obsolete("This constructor is deprecated. Use 'QueryInteractionsHandled(int serviceID, QueryTimeWindow timeWindow, bool afterSLA)' instead.", true)]
		public QueryInteractionsHandled(int serviceID, int timeWindow, bool afterSLA):base(9)
		{
			// An integer of 30 becomes an NMinutes window of 30.
			QueryTimeWindow queryTimeWindow = new QueryTimeWindow(TimeWindow.NMinutes, timeWindow);
			// true becomes 1 and false becomes 0.
			int filter = (afterSLA?1:0);

			// The order is service, window, then filter.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_SERVICE, serviceID)); 
			// This adds the wrapped minutes window.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_TIMEWINDOW, queryTimeWindow)); 
			// The SLA filter is added last.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_INTX_HANDLED_SLA, filter));
		}

		/// <summary>
		/// Creates an instance of QueryInteractionsHandled with a specific service ID, time window, and with a filter on interactions
		/// handled after the service agreement level.
		/// </summary>
		/// <param name="serviceID">Service ID.</param>
		/// <param name="timeWindow">Time window with which to query.</param>
		/// <param name="afterSLA">Used to filter interactions handled after the service
		/// agreement level.  <see langword="true"/> if handled interactions for the service
		/// after the service's "Agreement Level". <see langword="false"/> if handled interactions
		/// for the service before and after the service's "Agreement Level".</param>
		public QueryInteractionsHandled(int serviceID, QueryTimeWindow timeWindow, bool afterSLA):base(9)
		{
			// true becomes 1 and false becomes 0.
			int filter = (afterSLA?1:0);

			// The order matches the obsolete integer overload.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_SERVICE, serviceID)); 
			// The caller's window goes second.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_TIMEWINDOW, timeWindow)); 
			// The SLA filter is added last.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_INTX_HANDLED_SLA, filter));
		}

		/// <summary>
		/// Creates an instance of QueryInteractionsHandled with a specific service ID, time window, minimum and maximum alerting seconds.
		/// Note: The timeWindow argument is assumed to be minutes.
		/// </summary>
		/// <param name="serviceID">Service ID.</param>
		/// <param name="timeWindow">Number of minutes to query.</param>
		/// <param name="minAlertingSecs">Minimum number of alerting seconds to include in the query.</param>
		/// <param name="maxAlertingSecs">Maximum number of alerting seconds to include in the query.</param>
		[Obsolete("This constructor is deprecated. Use 'QueryInteractionsHandled(int serviceID, QueryTimeWindow timeWindow, int minAlertingSecs, int maxAlertingSecs)' instead.", true)]
		public QueryInteractionsHandled(int serviceID, int timeWindow, int minAlertingSecs, int maxAlertingSecs):base(9)
		{
			// An integer of 60 becomes NMinutes of 60.
			QueryTimeWindow queryTimeWindow = new QueryTimeWindow(TimeWindow.NMinutes, timeWindow);

			// The order is service, window, minimum, then maximum, four criteria in all.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_SERVICE, serviceID)); 
			// This adds the wrapped window.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_TIMEWINDOW, queryTimeWindow)); 
			// The minimum is added before the maximum, and neither is checked.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_MIN_ALERTING_SECS, minAlertingSecs)); 
			// The maximum alerting seconds are added last.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_MAX_ALERTING_SECS, maxAlertingSecs));
		}

		/// <summary>
		/// Creates an instance of QueryInteractionsHandled with a specific service ID, time window, minimum and maximum alerting seconds.
		/// </summary>
		/// <param name="serviceID">Service ID.</param>
		/// <param name="timeWindow">Time window with which to query.</param>
		/// <param name="minAlertingSecs">Minimum number of alerting seconds to include in the query.</param>
		/// <param name="maxAlertingSecs">Maximum number of alerting seconds to include in the query.</param>
		public QueryInteractionsHandled(int serviceID, QueryTimeWindow timeWindow, int minAlertingSecs, int maxAlertingSecs):base(9)
		{
			// The order is service, window, minimum, then maximum.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_SERVICE, serviceID)); 
			// The caller's window is added as given.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_TIMEWINDOW, timeWindow)); 
			// The minimum alerting seconds are passed on unchecked.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_MIN_ALERTING_SECS, minAlertingSecs)); 
			// The maximum is added last.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_MAX_ALERTING_SECS, maxAlertingSecs));
		}
	}
}
