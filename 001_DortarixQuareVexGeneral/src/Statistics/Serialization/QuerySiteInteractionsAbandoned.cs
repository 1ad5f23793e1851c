namespace Dortarix.QuareVex.General.Statistics.Serialization
{
	using System;

	/// <summary>
	/// Represents queries to the Statistics service of type site interaction abandoned.
	/// </summary>
	[Serializable]
	[Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
	public class QuerySiteInteractionsAbandoned : StatisticsQuery
	{
		/// <summary>
		/// Creates an instance of QuerySiteInteractionsAbandoned with a specific site ID.
		/// </summary>
		/// <param name="siteID">Site ID.</param>
		public QuerySiteInteractionsAbandoned(int siteID):base(10)
		{
			// The site criterion is always first; every other constructor chains here.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_SITE, siteID));
		}

		/// <summary>
		/// Creates an instance of QuerySiteInteractionsAbandoned a specific site ID and time window.
		/// </summary>
		/// <param name="siteID">Site ID.</param>
		/// <param name="timeWindow">Time window with which to query.</param>
		public QuerySiteInteractionsAbandoned(int siteID, QueryTimeWindow timeWindow):this(siteID)
		{
			// The window is added after the site.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_TIMEWINDOW, timeWindow));
		}

		/// <summary>
		/// Creates an instance of QuerySiteInteractionsAbandoned with a specific site ID, service ID, and time window.
		/// </summary>
		/// <param name="siteID">Site ID.</param>
		/// <param name="serviceID">Service ID.</param>
		/// <param name="timeWindow">Time window with which to query.</param>
		public QuerySiteInteractionsAbandoned(int siteID, int serviceID, QueryTimeWindow timeWindow):this(siteID)
		{
			// The service goes between the site and the window.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_SERVICE, serviceID));

			// The window is added last in the service overload.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_TIMEWINDOW, timeWindow));
		}

		/// <summary>
		/// Creates an instance of QuerySiteInteractionsAbandoned with a specific site ID, time window, and agent ID.
		/// </summary>
		/// <param name="siteID">Site ID.</param>
		/// <param name="timeWindow">Time window with which to query.</param>
		/// <param name="agentID">Agent ID.</param>
		public QuerySiteInteractionsAbandoned(int siteID, QueryTimeWindow timeWindow, int agentID):this(siteID)
		{
			// The window is added before the agent, the reverse of the service overload.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_TIMEWINDOW, timeWindow));
			// The agent is added last.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_AGENT, agentID));
		}
	}
}
