/*
 * Builds a code 28 statistics query for one service. The service id is stored under criterion code
 * 1, optionally followed by a time window under code 2. The int-window constructor and the class
 * are marked obsolete with the error flag.
 */
using System;

namespace Dortarix.QuareVex.General.Statistics.Serialization
{
	[Serializable]
	[Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
	public class QueryBusinessOutcome : StatisticsQuery
	{
		/// <summary>
		/// There is no parameterless form, so a service id is always required.
		/// </summary>
		public QueryBusinessOutcome(int serviceID) : base(28)
		{
			CriteriaList.Add(new StatisticsQueryCriteria(1,serviceID));
		}

		[Obsolete("This constructor is deprecated. Use 'QueryBusinessOutcome(int serviceID, QueryTimeWindow timeWindow)' instead.", true)]
		public QueryBusinessOutcome(int serviceID, int timeWindow) : base(28)
		{
			// The int is wrapped as an NMinutes window. For example, 5 becomes
			// QueryTimeWindow(TimeWindow.NMinutes, 5).
			QueryTimeWindow qryTimeWindow = new QueryTimeWindow(TimeWindow.NMinutes, timeWindow);

			CriteriaList.Add(new StatisticsQueryCriteria(1,serviceID));
			CriteriaList.Add(new StatisticsQueryCriteria(2, qryTimeWindow));
		}

		public QueryBusinessOutcome(int serviceID, QueryTimeWindow timeWindow) : base(28)
		{
			CriteriaList.Add(new StatisticsQueryCriteria(1,serviceID));
			CriteriaList.Add(new StatisticsQueryCriteria(2, timeWindow));
		}  
	}
}
