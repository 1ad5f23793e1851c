namespace Dortarix.QuareVex.General.Statistics.Serialization
{
	using System;

	/// <summary>
	/// Represents queries to the Statistics service of type hold time for a site.
	/// </summary>
	[Serializable]
	[Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
	public class QuerySiteHoldTime : StatisticsQuery
	{
		/// <summary>
		/// Creates an instance of QuerySiteHoldTime with a specified site id.
		/// </summary>
		/// <param name="siteID">The site's id.</param>
		public QuerySiteHoldTime(int siteID):base(19)
		{
			// Every site hold-time query begins with the site criterion, and the other
			// constructors chain here so the site always comes first in CriteriaList.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_SITE, siteID));
		}

		/// <summary>
		/// Creates an instance of QuerySiteHoldTime with a specified site id and time window.
		/// </summary>
		/// <param name="siteID">The site's id.</param>
		/// <param name="timeWindow">The time window.</param>
		public QuerySiteHoldTime(int siteID, QueryTimeWindow timeWindow):this(siteID)
		{
			// The time window is added after the site criterion that the chained constructor
			// already put in place.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_TIMEWINDOW, timeWindow));
		}

		/// <summary>
		/// Creates an instance of QuerySiteHoldTime with a specified site id and defninition.
		/// </summary>
		/// <param name="siteID">The site's id.</param>
		/// <param name="serviceTimeFormula">The service time formula.</param>
		public QuerySiteHoldTime(int siteID, ServiceTimeFormula serviceTimeFormula):this(siteID)
		{
			// The formula enum is stored as its integer value, so reordering or renumbering
			// ServiceTimeFormula changes what the query sends.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_FORUMLA_USED, (int)serviceTimeFormula));
		}

		/// <summary>
		/// Creates an instance of QuerySiteHoldTime with a specified site id, time window, and service time forumla.
		/// </summary>
		/// <param name="siteID">The site's id.</param>
		/// <param name="timeWindow">The query time window.</param>
		/// <param name="serviceTimeFormula">The service time formula.</param>
		public QuerySiteHoldTime(int siteID, QueryTimeWindow timeWindow, ServiceTimeFormula  serviceTimeFormula):this(siteID, timeWindow)
		{
			// The site is added first, then the time window by the chained constructor, and the
			// formula comes last in the list.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_FORUMLA_USED, (int)serviceTimeFormula));
		}

		/// <summary>
		/// Creates an instance of QuerySiteHoldTime with a specified site id, service id, and time window.
		/// </summary>
		/// <param name="siteID">The site's id.</param>
		/// <param name="serviceID">The service's id.</param>
		/// <param name="timeWindow">The query time window.</param>
		public QuerySiteHoldTime(int siteID, int serviceID, QueryTimeWindow timeWindow):this(siteID)
		{
			// The service criterion goes between the site and the time window; only the site comes
			// from the chained constructor.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_SERVICE, serviceID));
			// The time window comes after the service here, while the agent overload below adds it
			// before the agent.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_TIMEWINDOW, timeWindow));
		}

		/// <summary>
		/// Creates an instance of QuerySiteHoldTime with a specified site id, time window, and agent id.
		/// </summary>
		/// <param name="siteID">The site's id.</param>
		/// <param name="timeWindow">The query time window.</param>
		/// <param name="agentID">The agent's id.</param>
		public QuerySiteHoldTime( int siteID, QueryTimeWindow timeWindow, int agentID):this(siteID)
		{
			// The time window is added before the agent, which is the reverse of the service
			// overload, where the service comes first.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_TIMEWINDOW, timeWindow));
			// The agent filter is added last and narrows the site query to one agent.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_AGENT, agentID));
		}
	}
}
