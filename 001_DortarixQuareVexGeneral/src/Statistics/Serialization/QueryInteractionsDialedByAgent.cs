namespace Dortarix.QuareVex.General.Statistics.Serialization
{
	using System;

	/// <summary>
	/// Represents queries to the Statistics service of type interaction dialed but only to find out if the agent dialed.
	/// </summary>
	[Serializable]
	[Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
	public class QueryInteractionsDialedByAgent : StatisticsQuery
	{
		/// <summary>
		/// Creates an instance of QueryInteractionsDialedByAgent.
		/// </summary>
		/// <param name="agentID">Agent ID.</param>
		public QueryInteractionsDialedByAgent(int agentID):base(13)
		{
			// The query shares type 13 with the service dialed query; the agent criterion sets it
			// apart.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_AGENT, agentID));
		}

		/// <summary>
		/// Creates an instance of QueryInteractionsDialedByAgent with a specific agent ID and time window.
		/// Note: The timeWindow argument is assumed to be minutes.
		/// </summary>
		/// <param name="agentID">Agent ID.</param>
		/// <param name="timeWindow">Number of minutes to query.</param>
		[Obsolete("This constructor is deprecated. Use 'QueryInteractionsDialedByAgent(int agentID, QueryTimeWindow timeWindow)' instead.", true)]
		public QueryInteractionsDialedByAgent(int agentID, int timeWindow):base(13)
		{
			// The integer is taken as minutes, so 20 becomes NMinutes of 20.
			QueryTimeWindow queryTimeWindow = new QueryTimeWindow(TimeWindow.NMinutes, timeWindow);

			// The agent is added first, then the window.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_AGENT, agentID)); 
			// This adds the wrapped window.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_TIMEWINDOW, queryTimeWindow)); 
		}

		/// <summary>
		/// Creates an instance of QueryInteractionsDialedByAgent with a specific agent ID and time window.
		/// </summary>
		/// <param name="agentID">Agent ID.</param>
		/// <param name="timeWindow">Time window with which to query.</param>
		public QueryInteractionsDialedByAgent(int agentID, QueryTimeWindow timeWindow):base(13)
		{
			// The agent is added first, then the window.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_AGENT, agentID)); 
			// The caller's window is added as given.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_TIMEWINDOW, timeWindow)); 
		}
	}
}
