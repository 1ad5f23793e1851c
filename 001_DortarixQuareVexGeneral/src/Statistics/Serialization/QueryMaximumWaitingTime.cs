namespace Dortarix.QuareVex.General.Statistics.Serialization
{
	using System;

	/// <summary>
	/// Represents queries to the Statistics service of type maximum waiting time.
	/// </summary>
	[Serializable]
	[Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
	public class QueryMaximumWaitingTime :StatisticsQuery
	{
		/// <summary>
		/// Creates an instance of QueryMaximumWaitingTime.
		/// </summary>
		public QueryMaximumWaitingTime():base(7)
		{
		}

		/// <summary>
		/// Creates an instance of QueryMaximumWaitingTime with a specific service ID.
		/// </summary>
		/// <param name="serviceID">Service ID.</param>
		public QueryMaximumWaitingTime(int serviceID):base(7)
		{
			// The service is the only filter available under query type 7; this class has no
			// window, site or agent overloads.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_SERVICE,serviceID));
		}
	}
}
