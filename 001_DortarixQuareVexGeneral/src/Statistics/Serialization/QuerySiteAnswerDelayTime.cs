/*
 * Builds the same code 14 statistics query as QueryAnswerDelayTimeByAgent, but always scoped by a
 * site id, which is stored first under criterion code 15. Overloads can then add a service id
 * under code 1, a time window under code 2, and a service time formula as an int under code 5.
 * Alternatively they can add an agent id under code 0, which is always appended last. No overload
 * combines service and agent, and none takes an int time window or is individually marked
 * obsolete.
 */
using System;

namespace Dortarix.QuareVex.General.Statistics.Serialization
{
	[Serializable]
	[Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
	public class QuerySiteAnswerDelayTime : StatisticsQuery
	{
		/// <summary>
		/// Only the site criterion is added.
		/// </summary>
		public QuerySiteAnswerDelayTime(int siteID) : base(14)
		{
			CriteriaList.Add(new StatisticsQueryCriteria(15,siteID));
		}

		public QuerySiteAnswerDelayTime(int siteID, QueryTimeWindow timeWindow) : base(14)
		{
            CriteriaList.Add(new StatisticsQueryCriteria(15, siteID));
			CriteriaList.Add(new StatisticsQueryCriteria(2, timeWindow));
		}

		public QuerySiteAnswerDelayTime(int siteID, ServiceTimeFormula serviceTimeFormula) : base(14)
		{
			CriteriaList.Add(new StatisticsQueryCriteria(15,siteID));
			// The enum is cast to int, so code 5 holds the numeric value.
			CriteriaList.Add(new StatisticsQueryCriteria(5,(int) serviceTimeFormula));
		}

		public QuerySiteAnswerDelayTime(int siteID, QueryTimeWindow timeWindow, ServiceTimeFormula serviceTimeFormula) : base(14)
		{
			CriteriaList.Add(new StatisticsQueryCriteria(15,siteID));
			CriteriaList.Add(new StatisticsQueryCriteria(2, timeWindow));
			CriteriaList.Add(new StatisticsQueryCriteria(5,(int) serviceTimeFormula));
		}

		/// <summary>
		/// The service id is added between the site and the window, giving 15, 1, 2.
		/// </summary>
		public QuerySiteAnswerDelayTime(int siteID, int serviceID, QueryTimeWindow timeWindow) : base(14)
		{
			CriteriaList.Add(new StatisticsQueryCriteria(15,siteID));
			CriteriaList.Add(new StatisticsQueryCriteria(1,serviceID));
			CriteriaList.Add(new StatisticsQueryCriteria(2, timeWindow));
		}

		public QuerySiteAnswerDelayTime(int siteID, int serviceID, ServiceTimeFormula serviceTimeFormula) : base(14)
		{
			CriteriaList.Add(new StatisticsQueryCriteria(15,siteID));
			CriteriaList.Add(new StatisticsQueryCriteria(1,serviceID));
			CriteriaList.Add(new StatisticsQueryCriteria(5,(int) serviceTimeFormula));
		}

		public QuerySiteAnswerDelayTime(int siteID, int serviceID, QueryTimeWindow timeWindow, ServiceTimeFormula serviceTimeFormula) : base(14)
		{
			CriteriaList.Add(new StatisticsQueryCriteria(15,siteID));
			CriteriaList.Add(new StatisticsQueryCriteria(1,serviceID));
			CriteriaList.Add(new StatisticsQueryCriteria(2, timeWindow));
			CriteriaList.Add(new StatisticsQueryCriteria(5,(int) serviceTimeFormula));
		}

		/// <summary>
		/// This overload is told apart from the service one by parameter position: here the int
		/// comes after the window and is treated as an agent id under code 0. For example, (3,
		/// window, 7) yields 15, 2 and then 0 with the value 7.
		/// </summary>
		public QuerySiteAnswerDelayTime(int siteID, QueryTimeWindow timeWindow, int agentID) : base(14)
		{
			CriteriaList.Add(new StatisticsQueryCriteria(15,siteID));			
			CriteriaList.Add(new StatisticsQueryCriteria(2, timeWindow));
			CriteriaList.Add(new StatisticsQueryCriteria(0,agentID));
		}

		public QuerySiteAnswerDelayTime(int siteID, ServiceTimeFormula serviceTimeFormula, int agentID) : base(14)
		{
			CriteriaList.Add(new StatisticsQueryCriteria(15,siteID));
			CriteriaList.Add(new StatisticsQueryCriteria(5,(int) serviceTimeFormula));
			CriteriaList.Add(new StatisticsQueryCriteria(0,agentID));
		}

		/// <summary>
		/// The full agent form yields 15, 2, 5, 0.
		/// </summary>
		public QuerySiteAnswerDelayTime(int siteID, QueryTimeWindow timeWindow, ServiceTimeFormula serviceTimeFormula, int agentID) : base(14)
		{
			CriteriaList.Add(new StatisticsQueryCriteria(15,siteID));
			CriteriaList.Add(new StatisticsQueryCriteria(2, timeWindow));
			CriteriaList.Add(new StatisticsQueryCriteria(5,(int) serviceTimeFormula));
			CriteriaList.Add(new StatisticsQueryCriteria(0,agentID));
		}  
	}
}
