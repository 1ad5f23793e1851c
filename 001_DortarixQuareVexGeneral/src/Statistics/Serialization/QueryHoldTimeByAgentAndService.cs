/*
 * Builds the code 19 statistics query with both an agent and a service criterion. Every
 * constructor adds code 0 with the agent id and then code 1 with the service id. Optionally, code
 * 2 follows with a time window and then code 5 with the service time formula as an int. The class
 * and the int-window overloads are marked obsolete with the error flag.
 */
using System;

namespace Dortarix.QuareVex.General.Statistics.Serialization
{
	[Serializable]
	[Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
	public class QueryHoldTimeByAgentAndService : StatisticsQuery
	{
		/// <summary>
		/// The two ids are added agent first and service second, and every overload keeps that
		/// order.
		/// </summary>
		public QueryHoldTimeByAgentAndService(int agentID, int serviceID) : base(19)
		{
			CriteriaList.Add(new StatisticsQueryCriteria(0,agentID));		
            CriteriaList.Add(new StatisticsQueryCriteria(1, serviceID));
		}

		[Obsolete("This constructor is deprecated. Use 'QueryHoldTimeByAgentAndService(int agentID, int serviceID, QueryTimeWindow timeWindow)' instead.", true)]
		public QueryHoldTimeByAgentAndService(int agentID, int serviceID, int timeWindow) : base(19)
		{
			// The minute count is wrapped as an NMinutes window. For example, 10 becomes
			// QueryTimeWindow(TimeWindow.NMinutes, 10).
			QueryTimeWindow qryTimeWindow = new QueryTimeWindow(TimeWindow.NMinutes, timeWindow);

			CriteriaList.Add(new StatisticsQueryCriteria(0,agentID));		
            CriteriaList.Add(new StatisticsQueryCriteria(1, serviceID));
			CriteriaList.Add(new StatisticsQueryCriteria(2, qryTimeWindow));
		}

		public QueryHoldTimeByAgentAndService(int agentID, int serviceID, QueryTimeWindow timeWindow) : base(19)
		{
			CriteriaList.Add(new StatisticsQueryCriteria(0,agentID));		
            CriteriaList.Add(new StatisticsQueryCriteria(1, serviceID));
			CriteriaList.Add(new StatisticsQueryCriteria(2, timeWindow));
		}

		public QueryHoldTimeByAgentAndService(int agentID, int serviceID, ServiceTimeFormula serviceTimeFormula) : base(19)
		{
			CriteriaList.Add(new StatisticsQueryCriteria(0,agentID));
            CriteriaList.Add(new StatisticsQueryCriteria(1, serviceID));
			// The formula enum is cast to int before it is stored under code 5.
			CriteriaList.Add(new StatisticsQueryCriteria(5,(int) serviceTimeFormula));
		}

		[Obsolete("This constructor is deprecated. Use 'QueryHoldTimeByAgentAndService(int agentID, int serviceID, QueryTimeWindow timeWindow, ServiceTimeFormula serviceTimeFormula)' instead.", true)]
		public QueryHoldTimeByAgentAndService(int agentID, int serviceID, int timeWindow, ServiceTimeFormula serviceTimeFormula) : base(19)
		{
			// Same wrapping as the three-argument obsolete overload, applied before the four
			// criteria are added.
			QueryTimeWindow qryTimeWindow = new QueryTimeWindow(TimeWindow.NMinutes, timeWindow);

			CriteriaList.Add(new StatisticsQueryCriteria(0,agentID));
            CriteriaList.Add(new StatisticsQueryCriteria(1, serviceID));
			CriteriaList.Add(new StatisticsQueryCriteria(2, qryTimeWindow));
			CriteriaList.Add(new StatisticsQueryCriteria(5,(int) serviceTimeFormula));
		}

		public QueryHoldTimeByAgentAndService(int agentID, int serviceID, QueryTimeWindow timeWindow, ServiceTimeFormula serviceTimeFormula) : base(19)
		{
			// The full form yields four criteria in the order 0, 1, 2, 5.
			CriteriaList.Add(new StatisticsQueryCriteria(0,agentID));
            CriteriaList.Add(new StatisticsQueryCriteria(1, serviceID));
			CriteriaList.Add(new StatisticsQueryCriteria(2, timeWindow));
			CriteriaList.Add(new StatisticsQueryCriteria(5,(int) serviceTimeFormula));
		}  
	}
}
