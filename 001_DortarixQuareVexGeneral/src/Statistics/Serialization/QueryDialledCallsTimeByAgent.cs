/*
 * Builds the same code 25 statistics query as QueryDialledCallsTime, but keyed by agent, with code
 * 0 holding the agent id. Here the time window under code 2 is added before the service time
 * formula under code 5, which is the reverse of the service-scoped class. The class and the
 * int-window overloads are marked obsolete with the error flag.
 */
using System;

namespace Dortarix.QuareVex.General.Statistics.Serialization
{
	[Serializable]
	[Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
	public class QueryDialledCallsTimeByAgent : StatisticsQuery
	{
		/// <summary>
		/// A single agent criterion is added, with no window or formula.
		/// </summary>
		public QueryDialledCallsTimeByAgent(int agentID) : base(25)
		{
			CriteriaList.Add(new StatisticsQueryCriteria(0,agentID));			
		}

		[Obsolete("This constructor is deprecated. Use 'QueryDialledCallsTimeByAgent(int agentID, QueryTimeWindow timeWindow)' instead.", true)]
		public QueryDialledCallsTimeByAgent(int agentID, int timeWindow) : base(25)
		{
			// For example, 45 becomes QueryTimeWindow(TimeWindow.NMinutes, 45).
			QueryTimeWindow qryTimeWindow = new QueryTimeWindow(TimeWindow.NMinutes, timeWindow);

			CriteriaList.Add(new StatisticsQueryCriteria(0,agentID));			
			CriteriaList.Add(new StatisticsQueryCriteria(2, qryTimeWindow));
		}

		public QueryDialledCallsTimeByAgent(int agentID, QueryTimeWindow timeWindow) : base(25)
		{
			CriteriaList.Add(new StatisticsQueryCriteria(0,agentID));			
			CriteriaList.Add(new StatisticsQueryCriteria(2, timeWindow));
		}

		public QueryDialledCallsTimeByAgent(int agentID, ServiceTimeFormula serviceTimeFormula) : base(25)
		{
			CriteriaList.Add(new StatisticsQueryCriteria(0,agentID));			
			// The enum is cast to int, so code 5 holds the numeric formula value.
			CriteriaList.Add(new StatisticsQueryCriteria(5,(int) serviceTimeFormula));
		}

		[Obsolete("This constructor is deprecated. Use 'QueryDialledCallsTimeByAgent(int agentID, QueryTimeWindow timeWindow, ServiceTimeFormula serviceTimeFormula)' instead.", true)]
		public QueryDialledCallsTimeByAgent(int agentID, int timeWindow, ServiceTimeFormula serviceTimeFormula) : base(25)
		{
			QueryTimeWindow qryTimeWindow = new QueryTimeWindow(TimeWindow.NMinutes, timeWindow);

			// The Add order gives 0, 2, 5.
			CriteriaList.Add(new StatisticsQueryCriteria(0,agentID));			
			CriteriaList.Add(new StatisticsQueryCriteria(2, qryTimeWindow));
			CriteriaList.Add(new StatisticsQueryCriteria(5,(int) serviceTimeFormula));
		}

		public QueryDialledCallsTimeByAgent(int agentID, QueryTimeWindow timeWindow, ServiceTimeFormula serviceTimeFormula) : base(25)
		{
			CriteriaList.Add(new StatisticsQueryCriteria(0,agentID));			
			CriteriaList.Add(new StatisticsQueryCriteria(2, timeWindow));
			CriteriaList.Add(new StatisticsQueryCriteria(5,(int) serviceTimeFormula));
		}  
	}
}
