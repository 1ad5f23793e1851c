namespace Dortarix.QuareVex.General.Statistics.Serialization
{
	using System;

	/// <summary>
	/// Represents queries to the Statistics service of type interaction rejected.
	/// </summary>
	[Serializable]
	[Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
	public class QueryInteractionsRejected : StatisticsQuery
	{
		/// <summary>
		/// Creates an instance of QueryInteractionsRejected.
		/// </summary>
		public QueryInteractionsRejected():base(11)
		{
		}

		/// <summary>
		/// Creates an instance of QueryInteractionsRejected with a specific service ID.
		/// </summary>
		/// <param name="serviceID">Service ID.</param>
		public QueryInteractionsRejected(int serviceID):base(11)
		{
			// The service is the only criterion under query type 11.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_SERVICE, serviceID));
		}

		/// <summary>
		/// Creates an instance of QueryInteractionsRejected with a specific service ID and time window.
		/// Note: The timeWindow argument is assumed to be minutes.
		/// </summary>
		/// <param name="serviceID">Service ID.</param>
		/// <param name="timeWindow">Number of minutes to query.</param>
		[Obsolete("This constructor is deprecated. Use 'QueryInteractionsRejected(int serviceID, QueryTimeWindow timeWindow)' instead.", true)]
		public QueryInteractionsRejected(int serviceID, int timeWindow):base(11)
		{
			// The integer is taken as minutes, so 15 becomes NMinutes of 15.
			QueryTimeWindow queryTimeWindow = new QueryTimeWindow(TimeWindow.NMinutes, timeWindow);

			// The service is added first, then the window.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_SERVICE, serviceID)); 
			// This adds the wrapped window.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_TIMEWINDOW, queryTimeWindow)); 
		}

		/// <summary>
		/// Creates an instance of QueryInteractionsRejected with a specific service ID and time window.
		/// </summary>
		/// <param name="serviceID">Service ID.</param>
		/// <param name="timeWindow">Time window with which to query.</param>
		public QueryInteractionsRejected(int serviceID, QueryTimeWindow timeWindow):base(11)
		{
			// The service is added first, then the window.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_SERVICE, serviceID)); 
			// The caller's window is added as given.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_TIMEWINDOW, timeWindow)); 
		}
	}
}
