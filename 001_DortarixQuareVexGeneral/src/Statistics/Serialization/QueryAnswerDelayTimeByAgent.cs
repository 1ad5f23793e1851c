/*
 * Builds an agent-scoped statistics query. Each constructor passes code 14 to the StatisticsQuery
 * base and then appends criteria to the inherited CriteriaList. Code 0 with the agent id always
 * comes first, then code 2 for a time window, then code 5 for a service time formula cast to int.
 * The class and its int-window constructors are marked obsolete with the error flag set, so
 * ordinary uses are compile errors.
 */
using System;

namespace Dortarix.QuareVex.General.Statistics.Serialization
{
	[Serializable]
	[Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
	public class QueryAnswerDelayTimeByAgent : StatisticsQuery
	{
		/// <summary>
		/// Only the agent criterion is added, so the query carries no window and no formula.
		/// </summary>
		public QueryAnswerDelayTimeByAgent(int agentID)
			: base(14)
		{
			CriteriaList.Add(new StatisticsQueryCriteria(0,agentID));
		}

		[Obsolete("This constructor is deprecated. Use 'QueryAnswerDelayTimeByAgent(int agentID, QueryTimeWindow timeWindow)' instead.", true)]
		public QueryAnswerDelayTimeByAgent(int agentID, int timeWindow) : base(14)
		{
			// The plain int is wrapped as an NMinutes window. For example, 15 becomes
			// QueryTimeWindow(TimeWindow.NMinutes, 15), which is the same shape that the
			// QueryTimeWindow overload receives directly.
			QueryTimeWindow qryTimeWindow = new QueryTimeWindow(TimeWindow.NMinutes, timeWindow);

			CriteriaList.Add(new StatisticsQueryCriteria(0,agentID));
			CriteriaList.Add(new StatisticsQueryCriteria(2, qryTimeWindow));
		}

		public QueryAnswerDelayTimeByAgent(int agentID, QueryTimeWindow timeWindow) : base(14)
		{
			CriteriaList.Add(new StatisticsQueryCriteria(0,agentID));
			CriteriaList.Add(new StatisticsQueryCriteria(2, timeWindow));
		}

		public QueryAnswerDelayTimeByAgent(int agentID, ServiceTimeFormula serviceTimeFormula) : base(14)
		{
			CriteriaList.Add(new StatisticsQueryCriteria(0,agentID));
			// The enum is stored as its underlying int, so the criterion holds a number rather
			// than the enum type.
			CriteriaList.Add(new StatisticsQueryCriteria(5,(int) serviceTimeFormula));
		} 

		[Obsolete("This constructor is deprecated. Use 'QueryAnswerDelayTimeByAgent(int agentID, QueryTimeWindow timeWindow, ServiceTimeFormula serviceTimeFormula)' instead.", true)]
		public QueryAnswerDelayTimeByAgent(int agentID, int timeWindow, ServiceTimeFormula serviceTimeFormula) : base(14)
		{
			QueryTimeWindow qryTimeWindow = new QueryTimeWindow(TimeWindow.NMinutes, timeWindow);

			CriteriaList.Add(new StatisticsQueryCriteria(0,agentID));
			CriteriaList.Add(new StatisticsQueryCriteria(2, qryTimeWindow));
			CriteriaList.Add(new StatisticsQueryCriteria(5,(int) serviceTimeFormula));
		}

		public QueryAnswerDelayTimeByAgent(int agentID, QueryTimeWindow timeWindow, ServiceTimeFormula serviceTimeFormula) : base(14)
		{
			CriteriaList.Add(new StatisticsQueryCriteria(0,agentID));
			CriteriaList.Add(new StatisticsQueryCriteria(2, timeWindow));
			CriteriaList.Add(new StatisticsQueryCriteria(5,(int) serviceTimeFormula));
		}  
	}
}
