namespace Dortarix.QuareVex.General.Statistics.Serialization
{
	using System;

	/// <summary>
	/// Represents queries to the Statistics service of type site interaction handled.
	/// </summary>
	[Serializable]
	[Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
	public class QuerySiteInteractionsHandled : StatisticsQuery
	{
		/// <summary>
		/// Creates an instance of QuerySiteInteractionsHandled with a specific site ID.
		/// </summary>
		/// <param name="siteID">Site ID.</param>
		public QuerySiteInteractionsHandled(int siteID):base(9)
		{
			// The site criterion is always first; every other constructor chains here.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_SITE, siteID));
		}

		/// <summary>
		/// Creates an instance of QuerySiteInteractionsHandled a specific site ID and time window.
		/// </summary>
		/// <param name="siteID">Site ID.</param>
		/// <param name="timeWindow">Time window with which to query.</param>
		public QuerySiteInteractionsHandled(int siteID, QueryTimeWindow timeWindow):this(siteID)
		{
			// The window is added after the site.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_TIMEWINDOW, timeWindow));
		}

		/// <summary>
		/// Creates an instance of QuerySiteInteractionsHandled with a specific site ID, service ID, and time window.
		/// </summary>
		/// <param name="siteID">Site ID.</param>
		/// <param name="serviceID">Service ID.</param>
		/// <param name="timeWindow">Time window with which to query.</param>
		public QuerySiteInteractionsHandled(int siteID, int serviceID, QueryTimeWindow timeWindow):this(siteID)
		{
			// The service goes between the site and the window.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_SERVICE, serviceID));

			// The window is added last in the service overload.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_TIMEWINDOW, timeWindow));
		}

		/// <summary>
		/// Creates an instance of QuerySiteInteractionsHandled with a specific site ID, time window, and agent ID.
		/// </summary>
		/// <param name="siteID">Site ID.</param>
		/// <param name="timeWindow">Time window with which to query.</param>
		/// <param name="agentID">Agent ID.</param>
		public QuerySiteInteractionsHandled(int siteID, QueryTimeWindow timeWindow, int agentID):this(siteID)
		{
			// The window is added before the agent, the reverse of the service overload.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_TIMEWINDOW, timeWindow));
			// The agent is added last.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_AGENT, agentID));
		}
	}
}
