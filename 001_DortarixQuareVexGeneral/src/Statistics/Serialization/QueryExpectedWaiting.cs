/*
 * Builds a code 26 statistics query for one service. The service id goes under criterion code 1,
 * an optional session id under code 14, and a time window under code 2, appended in that order to
 * the inherited CriteriaList. A time window can only be given together with a session id.
 */
using System;

namespace Dortarix.QuareVex.General.Statistics.Serialization
{
	[Serializable]
	[Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
	public class QueryExpectedWaiting : StatisticsQuery
	{
		/// <summary>
		/// Only the service criterion is added.
		/// </summary>
		public QueryExpectedWaiting(int serviceID) : base(26)
		{
			CriteriaList.Add(new StatisticsQueryCriteria(1,serviceID));
		}

		/// <summary>
		/// The session id follows the service id, so the list holds 1 and then 14.
		/// </summary>
		public QueryExpectedWaiting(int serviceID, int sessionID) : base(26)
		{
			CriteriaList.Add(new StatisticsQueryCriteria(1,serviceID));			
			CriteriaList.Add(new StatisticsQueryCriteria(14,sessionID));
		}

		[Obsolete("This constructor is deprecated. Use 'QueryExpectedWaiting(int serviceID, int sessionID, QueryTimeWindow timeWindow)' instead.", true)]
		public QueryExpectedWaiting(int serviceID, int sessionID, int timeWindow) : base(26)
		{
			CriteriaList.Add(new StatisticsQueryCriteria(1,serviceID));			
			CriteriaList.Add(new StatisticsQueryCriteria(14,sessionID));
			CriteriaList.Add(new StatisticsQueryCriteria(2, timeWindow));
		}

		/// <summary>
		/// Three criteria result, in the order 1, 14, 2.
		/// </summary>
		public QueryExpectedWaiting(int serviceID, int sessionID, QueryTimeWindow timeWindow) : base(26)
		{
			CriteriaList.Add(new StatisticsQueryCriteria(1,serviceID));			
			CriteriaList.Add(new StatisticsQueryCriteria(14,sessionID));
			CriteriaList.Add(new StatisticsQueryCriteria(2, timeWindow));
		}  
	}
}
