namespace Dortarix.QuareVex.General.Statistics.Serialization
{
	using System;

	/// <summary>
	/// Represents queries to the Statistics service of type site interactions rejected.
	/// </summary>
	[Serializable]
	[Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
	public class QuerySiteInteractionsRejected : StatisticsQuery
	{
		/// <summary>
		/// Creates an instance of QuerySiteInteractionsRejected with a specific site ID.
		/// </summary>
		/// <param name="siteID">Site ID.</param>
		public QuerySiteInteractionsRejected(int siteID):base(11)
		{
			// The site criterion is always first; both other constructors chain here.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_SITE, siteID));
		}

		/// <summary>
		/// Creates an instance of QuerySiteInteractionsRejected a specific site ID and time window.
		/// </summary>
		/// <param name="siteID">Site ID.</param>
		/// <param name="timeWindow">Time window with which to query.</param>
		public QuerySiteInteractionsRejected(int siteID, QueryTimeWindow timeWindow):this(siteID)
		{
			// The window is added after the site.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_TIMEWINDOW, timeWindow));
		}

		/// <summary>
		/// Creates an instance of QuerySiteInteractionsRejected with a specific site ID, service ID, and time window.
		/// </summary>
		/// <param name="siteID">Site ID.</param>
		/// <param name="serviceID">Service ID.</param>
		/// <param name="timeWindow">Time window with which to query.</param>
		public QuerySiteInteractionsRejected(int siteID, int serviceID, QueryTimeWindow timeWindow):this(siteID)
		{
			// The service goes between the site and the window; there is no agent overload here.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_SERVICE, serviceID));

			// The window is added last.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_TIMEWINDOW, timeWindow));
		}
	}
}
