/*
 * Builds the code 19 statistics query used by QueryHoldTime, but keyed by agent. Code 0 carries
 * the agent id first, then optionally code 2 for a time window and code 5 for the service time
 * formula as an int. The class and the int-window overloads are marked obsolete with the error
 * flag.
 */
using System;

namespace Dortarix.QuareVex.General.Statistics.Serialization
{
	[Serializable]
	[Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
	public class QueryHoldTimeByAgent : StatisticsQuery
	{
		/// <summary>
		/// Only the agent criterion is added.
		/// </summary>
		public QueryHoldTimeByAgent(int agentID) : base(19)
		{
			CriteriaList.Add(new StatisticsQueryCriteria(0,agentID));		
		}

		[Obsolete("This constructor is deprecated. Use 'QueryHoldTimeByAgent(int agentID, QueryTimeWindow timeWindow)' instead.", true)]
		public QueryHoldTimeByAgent(int agentID, int timeWindow) : base(19)
		{
			// For example, 30 becomes QueryTimeWindow(TimeWindow.NMinutes, 30).
			QueryTimeWindow qryTimeWindow = new QueryTimeWindow(TimeWindow.NMinutes, timeWindow);

			CriteriaList.Add(new StatisticsQueryCriteria(0,agentID));		
			CriteriaList.Add(new StatisticsQueryCriteria(2, qryTimeWindow));
		}

		public QueryHoldTimeByAgent(int agentID, QueryTimeWindow timeWindow) : base(19)
		{
			CriteriaList.Add(new StatisticsQueryCriteria(0,agentID));		
			CriteriaList.Add(new StatisticsQueryCriteria(2, timeWindow));
		}

		public QueryHoldTimeByAgent(int agentID, ServiceTimeFormula serviceTimeFormula) : base(19)
		{
			CriteriaList.Add(new StatisticsQueryCriteria(0,agentID));
			// The cast stores the enum as an int under code 5.
			CriteriaList.Add(new StatisticsQueryCriteria(5,(int) serviceTimeFormula));
		}

		[Obsolete("This constructor is deprecated. Use 'QueryHoldTimeByAgent(int agentID, QueryTimeWindow timeWindow, ServiceTimeFormula serviceTimeFormula)' instead.", true)]
		public QueryHoldTimeByAgent(int agentID, int timeWindow, ServiceTimeFormula serviceTimeFormula) : base(19)
		{
			QueryTimeWindow qryTimeWindow = new QueryTimeWindow(TimeWindow.NMinutes, timeWindow);

			CriteriaList.Add(new StatisticsQueryCriteria(0,agentID));
			CriteriaList.Add(new StatisticsQueryCriteria(2, qryTimeWindow));
			CriteriaList.Add(new StatisticsQueryCriteria(5,(int) serviceTimeFormula));
		}

		public QueryHoldTimeByAgent(int agentID, QueryTimeWindow timeWindow, ServiceTimeFormula serviceTimeFormula) : base(19)
		{
			// The resulting order is 0, 2, 5.
			CriteriaList.Add(new StatisticsQueryCriteria(0,agentID));
			CriteriaList.Add(new StatisticsQueryCriteria(2, timeWindow));
			CriteriaList.Add(new StatisticsQueryCriteria(5,(int) serviceTimeFormula));
		}  
	}
}
