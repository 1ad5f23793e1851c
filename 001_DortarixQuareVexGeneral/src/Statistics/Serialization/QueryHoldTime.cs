/*
 * Builds a code 19 statistics query scoped by service. Constructors add code 1 for the service id,
 * then code 2 for a time window, then code 5 for the service time formula as an int. The
 * parameterless form adds nothing. The class and the int-window overloads are marked obsolete with
 * the error flag.
 */
using System;

namespace Dortarix.QuareVex.General.Statistics.Serialization
{
	[Serializable]
	[Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
	public class QueryHoldTime : StatisticsQuery
	{
		/// <summary>
		/// CriteriaList gets no entries, leaving only the query code 19.
		/// </summary>
		public QueryHoldTime() : base(19)
		{}
		public QueryHoldTime(int serviceID) : base(19)
		{
			CriteriaList.Add(new StatisticsQueryCriteria(1,serviceID));
		}

		[Obsolete("This constructor is deprecated. Use 'QueryHoldTime(int serviceID, QueryTimeWindow timeWindow)' instead.", true)]
		public QueryHoldTime(int serviceID, int timeWindow) : base(19)
		{
			// For example, 15 becomes QueryTimeWindow(TimeWindow.NMinutes, 15) under code 2.
			QueryTimeWindow qryTimeWindow = new QueryTimeWindow(TimeWindow.NMinutes, timeWindow);

			CriteriaList.Add(new StatisticsQueryCriteria(1,serviceID));
			CriteriaList.Add(new StatisticsQueryCriteria(2, qryTimeWindow));
		}

		public QueryHoldTime(int serviceID, QueryTimeWindow timeWindow) : base(19)
		{
			CriteriaList.Add(new StatisticsQueryCriteria(1,serviceID));
			CriteriaList.Add(new StatisticsQueryCriteria(2, timeWindow));
		}
		
		public QueryHoldTime(int serviceID, ServiceTimeFormula serviceTimeFormula) : base(19)
		{
			CriteriaList.Add(new StatisticsQueryCriteria(1,serviceID));
			// The formula is stored as its int value under code 5.
			CriteriaList.Add(new StatisticsQueryCriteria(5,(int) serviceTimeFormula));
		}

		[Obsolete("This constructor is deprecated. Use 'QueryHoldTime(int serviceID, QueryTimeWindow timeWindow, ServiceTimeFormula serviceTimeFormula)' instead.", true)]
		public QueryHoldTime(int serviceID, int timeWindow, ServiceTimeFormula serviceTimeFormula) : base(19)
		{
			QueryTimeWindow qryTimeWindow = new QueryTimeWindow(TimeWindow.NMinutes, timeWindow);

			CriteriaList.Add(new StatisticsQueryCriteria(1,serviceID));
			CriteriaList.Add(new StatisticsQueryCriteria(2, qryTimeWindow));
			CriteriaList.Add(new StatisticsQueryCriteria(5,(int) serviceTimeFormula));
		}

		public QueryHoldTime(int serviceID, QueryTimeWindow timeWindow, ServiceTimeFormula serviceTimeFormula) : base(19)
		{
			// The Add order gives 1, 2, 5, the reverse of QueryAvailableTime for the last two
			// criteria.
			CriteriaList.Add(new StatisticsQueryCriteria(1,serviceID));
			CriteriaList.Add(new StatisticsQueryCriteria(2, timeWindow));
			CriteriaList.Add(new StatisticsQueryCriteria(5,(int) serviceTimeFormula));
		}  
	}
}
