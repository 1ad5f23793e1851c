namespace Dortarix.QuareVex.General.Statistics.Serialization
{
	using System;

	/// <summary>
	/// Represents queries to the Statistics service of type interaction overflowed.
	/// </summary>
	[Serializable]
	[Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
	public class QueryInteractionsOverflowed : StatisticsQuery
	{
		/// <summary>
		/// Creates an instance of QueryInteractionsOverflowed.
		/// </summary>
		public QueryInteractionsOverflowed():base(12)
		{
		}

		/// <summary>
		/// Creates an instance of QueryInteractionsOverflowed with a specific service ID.
		/// </summary>
		/// <param name="serviceID">Service ID.</param>
		public QueryInteractionsOverflowed(int serviceID):base(12)
		{
			// The service is the only criterion under query type 12.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_SERVICE, serviceID));
		}

		/// <summary>
		/// Creates an instance of QueryInteractionsOverflowed with a specific service ID and time window.
		/// Note: The timeWindow argument is assumed to be minutes.
		/// </summary>
		/// <param name="serviceID">Service ID.</param>
		/// <param name="timeWindow">Number of minutes to query.</param>
		[Obsolete("This constructor is deprecated. Use 'QueryInteractionsOverflowed(int serviceID, QueryTimeWindow timeWindow)' instead.", true)]
		public QueryInteractionsOverflowed(int serviceID, int timeWindow):base(12)
		{
			// The integer is taken as minutes, so 15 becomes NMinutes of 15.
			QueryTimeWindow queryTimeWindow = new QueryTimeWindow(TimeWindow.NMinutes, timeWindow);

			// The service is added first, then the window.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_SERVICE, serviceID)); 
			// This adds the wrapped window.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_TIMEWINDOW, queryTimeWindow)); 
		}

		/// <summary>
		/// Creates an instance of QueryInteractionsOverflowed with a specific service ID and time window.
		/// </summary>
		/// <param name="serviceID">Service ID.</param>
		/// <param name="timeWindow">Time window with which to query.</param>
		public QueryInteractionsOverflowed(int serviceID, QueryTimeWindow timeWindow):base(12)
		{
			// The service is added first, then the window.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_SERVICE, serviceID)); 
			// The caller's window is added as given.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_TIMEWINDOW, timeWindow)); 
		}
	}
}
