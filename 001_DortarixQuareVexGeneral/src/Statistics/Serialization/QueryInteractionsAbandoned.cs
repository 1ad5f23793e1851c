namespace Dortarix.QuareVex.General.Statistics.Serialization
{
	using System;

	/// <summary>
	/// Represents queries to the Statistics service of type interactions abandoned.
	/// </summary>
	[Serializable]
	[Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
	public class QueryInteractionsAbandoned : StatisticsQuery
	{
		/// <summary>
		/// Creates an instance of QueryInteractionsAbandoned.
		/// </summary>
		public QueryInteractionsAbandoned():base(10)
		{
		}

		/// <summary>
		/// Creates an instance of QueryInteractionsAbandoned with a specific service ID.
		/// </summary>
		/// <param name="serviceID">Service ID.</param>
		public QueryInteractionsAbandoned(int serviceID):base(10)
		{
			// The service is the only criterion; the parameterless constructor adds none at all.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_SERVICE, serviceID));
		}

		/// <summary>
		/// Creates an instance of QueryInteractionsAbandoned with a specific service ID and time window.
		/// Note: The timeWindow argument is assumed to be minutes.
		/// </summary>
		/// <param name="serviceID">Service ID.</param>
		/// <param name="timeWindow">Number of minutes to query.</param>
		[Obsolete("This constructor is deprecated. Use 'QueryInteractionsAbandoned(int serviceID, QueryTimeWindow timeWindow)' instead.", true)]
		public QueryInteractionsAbandoned(int serviceID, int timeWindow):base(10)
		{
			// The bare integer is wrapped as an NMinutes window, so a value of 15 asks for the
			// last 15 minutes.
			QueryTimeWindow queryTimeWindow = new QueryTimeWindow(TimeWindow.NMinutes, timeWindow);

			// The service is added before the time window, the same order as the QueryTimeWindow
			// overload.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_SERVICE, serviceID)); 
			// This adds the wrapped window, not the raw integer passed in.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_TIMEWINDOW, queryTimeWindow)); 
		}

		/// <summary>
		/// Creates an instance of QueryInteractionsAbandoned with a specific service ID and time window.
		/// </summary>
		/// <param name="serviceID">Service ID.</param>
		/// <param name="timeWindow">Time window with which to query.</param>
		public QueryInteractionsAbandoned(int serviceID, QueryTimeWindow timeWindow):base(10)
		{
			// Unlike the site queries, this constructor calls base directly and chains to no other
			// constructor, so it adds every criterion itself.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_SERVICE, serviceID)); 
			// The caller's window is added as given, with no conversion.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_TIMEWINDOW, timeWindow)); 
		}

		/// <summary>
		/// Creates an instance of QueryInteractionsAbandoned with a specific service ID and filter on interactions
		/// abandoned after the service agreement level.
		/// </summary>
		/// <param name="serviceID">Service ID.</param>
		/// <param name="afterSLA">Used to filter interactions abandoned after the service
		/// agreement level. <see langword="true"/> if abandoned interactions for the service
		/// after the service's "Agreement Level". <see langword="false"/> if abandoned interactions
		/// for the service before and after the service's "Agreement Level".</param>
		public QueryInteractionsAbandoned(int serviceID, bool afterSLA):base(10)
		{
			// The flag is sent as an integer, 1 for after the agreement level only and 0 for
			// before and after.
			int filter = (afterSLA?1:0);

			// The service comes first and the agreement-level filter follows it.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_SERVICE, serviceID));
			// This is the abandoned-specific SLA criterion; the handled queries use
			// SIGCRIT_INTX_HANDLED_SLA instead.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_INTX_ABAN_SLA, filter));
		}

		/// <summary>
		/// Creates an instance of QueryInteractionsAbandoned with a specific service ID, time window and with a filter on interactions
		/// abandoned after the service agreement level.
		/// </summary>
		/// <param name="serviceID">Service ID.</param>
		/// <param name="timeWindow">Number of minutes to query.</param>
		/// <param name="afterSLA">Used to filter interactions abandoned after the service
		/// agreement level.  <see langword="true"/> if abandoned interactions for the service
		/// after the service's "Agreement Level". <see langword="false"/> if abandoned interactions
		/// for the service before and after the service's "Agreement Level".</param>
		[Obsolete("This constructor is deprecated. Use 'QueryInteractionsAbandoned(int serviceID, QueryTimeWindow timeWindow, bool afterSLA)' instead.", true)]
		public QueryInteractionsAbandoned(int serviceID, int timeWindow, bool afterSLA):base(10)
		{
			// An integer of 30 becomes an NMinutes window of 30, the same as the two-argument
			// overload.
			QueryTimeWindow queryTimeWindow = new QueryTimeWindow(TimeWindow.NMinutes, timeWindow);
			// true becomes 1 and false becomes 0.
			int filter = (afterSLA?1:0);

			// The order is service, then window, then the SLA filter.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_SERVICE, serviceID)); 
			// This adds the wrapped minutes window.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_TIMEWINDOW, queryTimeWindow)); 
			// The filter is added last, so the list holds three criteria.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_INTX_ABAN_SLA, filter));
		}

		/// <summary>
		/// Creates an instance of QueryInteractionsAbandoned with a specific service ID, time window, and with a filter on interactions
		/// abandoned after the service agreement level.
		/// </summary>
		/// <param name="serviceID">Service ID.</param>
		/// <param name="timeWindow">Time window with which to query.</param>
		/// <param name="afterSLA">Used to filter interactions abandoned after the service
		/// agreement level. <see langword="true"/> if abandoned interactions for the service
		/// after the service's "Agreement Level". <see langword="false"/> if abandoned interactions
		/// for the service before and after the service's "Agreement Level".</param>
		public QueryInteractionsAbandoned(int serviceID, QueryTimeWindow timeWindow, bool afterSLA):base(10)
		{
			// true becomes 1 (after the agreement level only) and false becomes 0.
			int filter = (afterSLA?1:0);

			// The criteria order matches the obsolete integer-minute overload, so both build the
			// same list.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_SERVICE, serviceID)); 
			// The caller's window goes second.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_TIMEWINDOW, timeWindow)); 
			// The SLA filter is added last.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_INTX_ABAN_SLA, filter));
		}
	}
}
