/*
 * Builds the same code 23 statistics query as QueryAvailableTime, but keyed by agent. Code 0
 * carries the agent id instead of code 1 with a service id. After that criterion, the constructors
 * add code 2 for a time window and then code 5 for the service time formula as an int. Two
 * constructors and the class itself are marked obsolete with the error flag.
 */
using System;

namespace Dortarix.QuareVex.General.Statistics.Serialization
{
	[Serializable]
	[Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
	public class QueryAvailableTimeByAgent : StatisticsQuery
	{
		public QueryAvailableTimeByAgent(int agentID) : base(23)
		{
			CriteriaList.Add(new StatisticsQueryCriteria(0,agentID));		
		}

		[Obsolete("This constructor is deprecated. Use 'QueryAvailableTimeByAgent(int agentID, QueryTimeWindow timeWindow)' instead.", true)]
		public QueryAvailableTimeByAgent(int agentID, int timeWindow) : base(23)
		{
			// The int is wrapped as QueryTimeWindow(TimeWindow.NMinutes, timeWindow). For example,
			// 60 yields a 60-unit NMinutes window under criterion code 2.
			QueryTimeWindow qryTimeWindow = new QueryTimeWindow(TimeWindow.NMinutes, timeWindow);

			CriteriaList.Add(new StatisticsQueryCriteria(0,agentID));		
			CriteriaList.Add(new StatisticsQueryCriteria(2, qryTimeWindow));
		}

		public QueryAvailableTimeByAgent(int agentID, QueryTimeWindow timeWindow) : base(23)
		{
			CriteriaList.Add(new StatisticsQueryCriteria(0,agentID));		
			CriteriaList.Add(new StatisticsQueryCriteria(2, timeWindow));
		}

		public QueryAvailableTimeByAgent(int agentID, ServiceTimeFormula serviceTimeFormula) : base(23)
		{
			CriteriaList.Add(new StatisticsQueryCriteria(0,agentID));
			// The formula enum is cast to int before it is stored under code 5.
			CriteriaList.Add(new StatisticsQueryCriteria(5,(int) serviceTimeFormula));
		}

		[Obsolete("This constructor is deprecated. Use 'QueryAvailableTimeByAgent(int agentID, QueryTimeWindow timeWindow, ServiceTimeFormula serviceTimeFormula)' instead.", true)]
		public QueryAvailableTimeByAgent(int agentID, int timeWindow, ServiceTimeFormula serviceTimeFormula) : base(23)
		{
			QueryTimeWindow qryTimeWindow = new QueryTimeWindow(TimeWindow.NMinutes, timeWindow);

			CriteriaList.Add(new StatisticsQueryCriteria(0,agentID));
			CriteriaList.Add(new StatisticsQueryCriteria(2, qryTimeWindow));
			CriteriaList.Add(new StatisticsQueryCriteria(5,(int) serviceTimeFormula));
		}

		public QueryAvailableTimeByAgent(int agentID, QueryTimeWindow timeWindow, ServiceTimeFormula serviceTimeFormula) : base(23)
		{
			CriteriaList.Add(new StatisticsQueryCriteria(0,agentID));
			CriteriaList.Add(new StatisticsQueryCriteria(2, timeWindow));
			CriteriaList.Add(new StatisticsQueryCriteria(5,(int) serviceTimeFormula));
		}  
	}
}
