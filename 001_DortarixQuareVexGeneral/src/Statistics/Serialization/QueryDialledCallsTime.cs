/*
 * Builds a code 25 statistics query scoped by service. Each constructor passes 25 to the
 * StatisticsQuery base and adds code 1 with the service id, then optionally code 5 with the
 * service time formula as an int, then code 2 with a time window. When both are present, the
 * formula precedes the window in CriteriaList. The int-window overloads and the class are marked
 * obsolete with the error flag.
 */
using System;

namespace Dortarix.QuareVex.General.Statistics.Serialization
{
	[Serializable]
	[Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
	public class QueryDialledCallsTime : StatisticsQuery
	{
		/// <summary>
		/// Only the service criterion is added, so there is no window and no formula.
		/// </summary>
		public QueryDialledCallsTime(int serviceID) : base(25)
		{
			CriteriaList.Add(new StatisticsQueryCriteria(1,serviceID));			
		}

		[Obsolete("This constructor is deprecated. Use 'QueryDialledCallsTime(int serviceID, QueryTimeWindow timeWindow)' instead.", true)]
		public QueryDialledCallsTime(int serviceID, int timeWindow) : base(25)
		{
			// For example, 20 becomes QueryTimeWindow(TimeWindow.NMinutes, 20) before being added
			// under code 2.
			QueryTimeWindow qryTimeWindow = new QueryTimeWindow(TimeWindow.NMinutes, timeWindow);

			CriteriaList.Add(new StatisticsQueryCriteria(1,serviceID));			
			CriteriaList.Add(new StatisticsQueryCriteria(2, qryTimeWindow));
		}

		public QueryDialledCallsTime(int serviceID, QueryTimeWindow timeWindow) : base(25)
		{
			CriteriaList.Add(new StatisticsQueryCriteria(1,serviceID));			
			CriteriaList.Add(new StatisticsQueryCriteria(2, timeWindow));
		}

		public QueryDialledCallsTime(int serviceID, ServiceTimeFormula serviceTimeFormula) : base(25)
		{
			CriteriaList.Add(new StatisticsQueryCriteria(1,serviceID));			
			CriteriaList.Add(new StatisticsQueryCriteria(5,(int) serviceTimeFormula));
		}

		[Obsolete("This constructor is deprecated. Use 'QueryDialledCallsTime(int serviceID, QueryTimeWindow timeWindow, ServiceTimeFormula serviceTimeFormula)' instead.", true)]
		public QueryDialledCallsTime(int serviceID, int timeWindow, ServiceTimeFormula serviceTimeFormula) : base(25)
		{
			QueryTimeWindow qryTimeWindow = new QueryTimeWindow(TimeWindow.NMinutes, timeWindow);

			// The Add order gives 1, 5, 2, the same as the non-obsolete three-argument overload.
			CriteriaList.Add(new StatisticsQueryCriteria(1,serviceID));			
			CriteriaList.Add(new StatisticsQueryCriteria(5,(int) serviceTimeFormula));
			CriteriaList.Add(new StatisticsQueryCriteria(2, qryTimeWindow));
		}

		public QueryDialledCallsTime(int serviceID, QueryTimeWindow timeWindow, ServiceTimeFormula serviceTimeFormula) : base(25)
		{
			CriteriaList.Add(new StatisticsQueryCriteria(1,serviceID));			
			CriteriaList.Add(new StatisticsQueryCriteria(5,(int) serviceTimeFormula));
			CriteriaList.Add(new StatisticsQueryCriteria(2, timeWindow));
		}  
	}
}
