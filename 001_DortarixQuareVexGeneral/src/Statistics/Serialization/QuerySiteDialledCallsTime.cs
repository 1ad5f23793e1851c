/*
 * Builds a code 25 statistics query scoped by site, matching QueryDialledCallsTime. The site id
 * always goes first under criterion code 15. Optional criteria are a service id under code 1, a
 * time window under code 2, a service time formula as an int under code 5, or an agent id under
 * code 0, which is appended last.
 */
using System;

namespace Dortarix.QuareVex.General.Statistics.Serialization
{
	[Serializable]
	[Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
	public class QuerySiteDialledCallsTime : StatisticsQuery
	{
		/// <summary>
		/// A single site criterion is added.
		/// </summary>
		public QuerySiteDialledCallsTime(int siteID) : base(25)
		{
			CriteriaList.Add(new StatisticsQueryCriteria(15,siteID));
		}

		public QuerySiteDialledCallsTime(int siteID, QueryTimeWindow timeWindow) : base(25)
		{
			CriteriaList.Add(new StatisticsQueryCriteria(15,siteID));
			CriteriaList.Add(new StatisticsQueryCriteria(2, timeWindow));
		}

		public QuerySiteDialledCallsTime(int siteID, ServiceTimeFormula serviceTimeFormula) : base(25)
		{
			CriteriaList.Add(new StatisticsQueryCriteria(15,siteID));
			CriteriaList.Add(new StatisticsQueryCriteria(5,(int) serviceTimeFormula));
		}

		public QuerySiteDialledCallsTime(int siteID, QueryTimeWindow timeWindow, ServiceTimeFormula serviceTimeFormula) : base(25)
		{
			// Here the formula is added before the window, giving 15, 5, 2.
			CriteriaList.Add(new StatisticsQueryCriteria(15,siteID));
			CriteriaList.Add(new StatisticsQueryCriteria(5,(int) serviceTimeFormula));
			CriteriaList.Add(new StatisticsQueryCriteria(2, timeWindow));
		}

		/// <summary>
		/// The service id sits between site and window, giving 15, 1, 2.
		/// </summary>
		public QuerySiteDialledCallsTime(int siteID, int serviceID, QueryTimeWindow timeWindow) : base(25)
		{
			CriteriaList.Add(new StatisticsQueryCriteria(15,siteID));
			CriteriaList.Add(new StatisticsQueryCriteria(1,serviceID));
			CriteriaList.Add(new StatisticsQueryCriteria(2, timeWindow));
		}

		/// <summary>
		/// The trailing int after the window is taken as an agent id under code 0, giving 15, 2, 0.
		/// </summary>
		public QuerySiteDialledCallsTime(int siteID, QueryTimeWindow timeWindow, int agentID) : base(25)
		{
			CriteriaList.Add(new StatisticsQueryCriteria(15,siteID));			
			CriteriaList.Add(new StatisticsQueryCriteria(2, timeWindow));
			CriteriaList.Add(new StatisticsQueryCriteria(0,agentID));
		}
	}
}
