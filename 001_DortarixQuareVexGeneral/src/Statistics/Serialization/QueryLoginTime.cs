namespace Dortarix.QuareVex.General.Statistics.Serialization
{
	using System;

	/// <summary>
	/// Represents queries to the Statistics service of type login time.
	/// </summary>
	[Serializable]
	[Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
	public class QueryLoginTime : StatisticsQuery
	{
		/// <summary>
		/// Creates an instance of QueryLoginTime.
		/// </summary>
		public QueryLoginTime():base(22) { }

		/// <summary>
		/// Creates an instance of QueryLoginTime with a specified service id.
		/// </summary>
		/// <param name="serviceID">The service's id.</param>
		public QueryLoginTime(int serviceID):base(22)
		{
			// The service is the only criterion under query type 22, and there is no time-window
			// overload in this class.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_SERVICE, serviceID)); 
		}

		/// <summary>
		/// Creates an instance of QueryLoginTime with a specified service id and service time formula.
		/// </summary>
		/// <param name="serviceID">The service's id.</param>
		/// <param name="serviceTimeFormula">The service time formula.</param>
		public QueryLoginTime(int serviceID, ServiceTimeFormula serviceTimeFormula):this(serviceID)
		{
			// The formula follows the service added by the chained constructor and is stored as
			// its integer value.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_FORUMLA_USED, (int)serviceTimeFormula));
		}
	}
}
