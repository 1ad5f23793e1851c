/*
 * Builds a code 23 statistics query scoped by service. Each constructor calls the StatisticsQuery
 * base with 23 and appends criteria to the inherited CriteriaList: code 1 for the service id, code
 * 5 for the service time formula as an int, and code 2 for a time window. When both a formula and
 * a window are given, the formula criterion is added before the window. The parameterless
 * constructor adds nothing.
 */
using System;

namespace Dortarix.QuareVex.General.Statistics.Serialization
{
	[Serializable]
	[Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
	public class QueryAvailableTime : StatisticsQuery
	{
		/// <summary>
		/// CriteriaList is left as the base provides it, so only the query code 23 is set.
		/// </summary>
		public QueryAvailableTime() : base(23)
		{}
		public QueryAvailableTime(int serviceID) : base(23)
		{
			CriteriaList.Add(new StatisticsQueryCriteria(1,serviceID));
		}

		[Obsolete("This constructor is deprecated. Use 'QueryAvailableTime(int serviceID, QueryTimeWindow timeWindow)' instead.", true)]
		public QueryAvailableTime(int serviceID, int timeWindow) : base(23)
		{
			QueryTimeWindow qryTimeWindow = new QueryTimeWindow(TimeWindow.NMinutes, timeWindow);

			CriteriaList.Add(new StatisticsQueryCriteria(1,serviceID));
			CriteriaList.Add(new StatisticsQueryCriteria(2, qryTimeWindow));
		}

		public QueryAvailableTime(int serviceID, QueryTimeWindow timeWindow) : base(23)
		{
			CriteriaList.Add(new StatisticsQueryCriteria(1,serviceID));
			CriteriaList.Add(new StatisticsQueryCriteria(2, timeWindow));
		}
		
		public QueryAvailableTime(int serviceID, ServiceTimeFormula serviceTimeFormula) : base(23)
		{
			CriteriaList.Add(new StatisticsQueryCriteria(1,serviceID));
			CriteriaList.Add(new StatisticsQueryCriteria(5,(int) serviceTimeFormula));
		}

		[Obsolete("This constructor is deprecated. Use 'QueryAvailableTime(int serviceID, QueryTimeWindow timeWindow, ServiceTimeFormula serviceTimeFormula)' instead.", true)]
		public QueryAvailableTime(int serviceID, int timeWindow, ServiceTimeFormula serviceTimeFormula) : base(23)
		{
			// The minute count becomes an NMinutes window. For example, 30 turns into
			// QueryTimeWindow(TimeWindow.NMinutes, 30) before it is added as criterion code 2.
			QueryTimeWindow qryTimeWindow = new QueryTimeWindow(TimeWindow.NMinutes, timeWindow);

			CriteriaList.Add(new StatisticsQueryCriteria(1,serviceID));
			CriteriaList.Add(new StatisticsQueryCriteria(5,(int) serviceTimeFormula));
			CriteriaList.Add(new StatisticsQueryCriteria(2, qryTimeWindow));
		}

		public QueryAvailableTime(int serviceID, QueryTimeWindow timeWindow, ServiceTimeFormula serviceTimeFormula) : base(23)
		{
			// The criteria land in the order 1, 5, 2, following the Add calls.
			CriteriaList.Add(new StatisticsQueryCriteria(1,serviceID));
			CriteriaList.Add(new StatisticsQueryCriteria(5,(int) serviceTimeFormula));
			CriteriaList.Add(new StatisticsQueryCriteria(2, timeWindow));
		}  
	}
}
