/*
 * Builds a code 8 statistics query for average waiting time. It can be narrowed by a service id
 * under criterion code 1 and a time window under code 2, added in that order to the inherited
 * CriteriaList. No formula overload exists here.
 */
using System;

namespace Dortarix.QuareVex.General.Statistics.Serialization
{
	[Serializable]
	[Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
	public class QueryAverageWaitingTime : StatisticsQuery
	{
		/// <summary>
		/// No criteria are added, so the query is identified only by code 8.
		/// </summary>
		public QueryAverageWaitingTime() : base(8)
		{}

		public QueryAverageWaitingTime(int serviceID) : base(8)
		{
			CriteriaList.Add(new StatisticsQueryCriteria(1,serviceID));
		}

		[Obsolete("This constructor is deprecated. Use 'QueryAverageWaitingTime(int serviceID, QueryTimeWindow timeWindow)' instead.", true)]
		public QueryAverageWaitingTime(int serviceID, int timeWindow) : base(8)
		{
			// For example, 10 becomes QueryTimeWindow(TimeWindow.NMinutes, 10).
			QueryTimeWindow qryTimeWindow = new QueryTimeWindow(TimeWindow.NMinutes, timeWindow);

			CriteriaList.Add(new StatisticsQueryCriteria(1,serviceID));
			CriteriaList.Add(new StatisticsQueryCriteria(2, qryTimeWindow));
		}

		public QueryAverageWaitingTime(int serviceID, QueryTimeWindow timeWindow) : base(8)
		{
			CriteriaList.Add(new StatisticsQueryCriteria(1,serviceID));
			CriteriaList.Add(new StatisticsQueryCriteria(2, timeWindow));
		}
	}
}
