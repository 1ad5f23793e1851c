namespace Dortarix.QuareVex.General.Statistics.Serialization
{
	using System;

	/// <summary>
	/// Represents queries to the Statistics service of type site interactions overflowed.
	/// </summary>
	[Serializable]
	[Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
	public class QuerySiteInteractionsOverflowed : StatisticsQuery
	{
		/// <summary>
		/// Creates an instance of QuerySiteInteractionsOverflowed with a specific site ID.
		/// </summary>
		/// <param name="siteID">Site ID.</param>
		public QuerySiteInteractionsOverflowed(int siteID):base(12)
		{
			// The site criterion is always first; both other constructors chain here.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_SITE, siteID));
		}

		/// <summary>
		/// Creates an instance of QuerySiteInteractionsOverflowed a specific site ID and time window.
		/// </summary>
		/// <param name="siteID">Site ID.</param>
		/// <param name="window">Time window with which to query.</param>
		public QuerySiteInteractionsOverflowed(int siteID, QueryTimeWindow window):this(siteID)
		{
			// The window is added after the site.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_TIMEWINDOW, window));
		}

		/// <summary>
		/// Creates an instance of QuerySiteInteractionsOverflowed with a specific site ID, service ID, and time window.
		/// </summary>
		/// <param name="siteID">Site ID.</param>
		/// <param name="serviceID">Service ID.</param>
		/// <param name="window">Time window with which to query.</param>
		public QuerySiteInteractionsOverflowed(int siteID, int serviceID, QueryTimeWindow window):this(siteID)
		{
			// The service goes between the site and the window; there is no agent overload here.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_SERVICE, serviceID));

			// The window is added last.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_TIMEWINDOW, window));
		}
	}
}
