namespace Dortarix.QuareVex.General.Statistics.Serialization
{
	using System;

	/// <summary>
	/// Represents queries to the Statistics service of type agent interactions abandoned.
	/// </summary>
	[Serializable]
	[Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
	public class QueryInteractionsAbandonedByAgent : StatisticsQuery
	{
		/// <summary>
		/// Creates an instance of QueryInteractionsAbandonedByAgent.
		/// </summary>
		/// <param name="agentID">Agent ID.</param>
		public QueryInteractionsAbandonedByAgent(int agentID):base(10)
		{
			// The query shares query type 10 with the service abandoned query; only the agent
			// criterion tells them apart.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_AGENT, agentID));
		}

		/// <summary>
		/// Creates an instance of QueryInteractionsAbandonedByAgent with a specific agent ID and time window.
		/// Note: The timeWindow argument is assumed to be minutes.
		/// </summary>
		/// <param name="agentID">Agent ID.</param>
		/// <param name="timeWindow">Number of minutes to query.</param>
		[Obsolete("This constructor is deprecated. Use 'QueryInteractionsAbandonedByAgent(int agentID, QueryTimeWindow timeWindow)' instead.", true)]
		public QueryInteractionsAbandonedByAgent(int agentID, int timeWindow):base(10)
		{
			// The integer is taken as minutes, so 60 becomes an NMinutes window of 60.
			QueryTimeWindow queryTimeWindow = new QueryTimeWindow(TimeWindow.NMinutes, timeWindow);

			// The agent is added first, then the window.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_AGENT, agentID)); 
			// This adds the wrapped window rather than the integer.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_TIMEWINDOW, queryTimeWindow)); 
		}

		/// <summary>
		/// Creates an instance of QueryInteractionsAbandonedByAgent with a specified agent ID and time window.
		/// </summary>
		/// <param name="agentID">Agent ID.</param>
		/// <param name="timeWindow">Time window with which to query.</param>
		public QueryInteractionsAbandonedByAgent(int agentID, QueryTimeWindow timeWindow):base(10)
		{
			// The agent is added first, then the window.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_AGENT, agentID)); 
			// The caller's window is added as given.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_TIMEWINDOW, timeWindow)); 
		}

		/// <summary>
		/// Creates an instance of QueryInteractionsAbandonedByAgent with a specified agent ID with filter on interactions
		/// abandoned after the agent agreement level.
		/// </summary>
		/// <param name="agentID">Agent ID.</param>
		/// <param name="afterSLA">Used to filter interactions abandoned after the service
		/// agreement level.  <see langword="true"/> if abandoned interactions for the service
		/// after the service's "Agreement Level". <see langword="false"/> if abandoned interactions
		/// for the service before and after the service's "Agreement Level".</param>
		[Obsolete("This is no longer a valid query.", true)]
		public QueryInteractionsAbandonedByAgent(int agentID, bool afterSLA):base(10)
		{
			// true becomes 1 and false becomes 0; this constructor is marked as no longer a valid
			// query.
			int filter = (afterSLA?1:0);

			// The agent comes first and the abandoned SLA filter follows.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_AGENT, agentID));
			// The same SLA criterion as the service query is used here, although it is keyed by
			// agent.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_INTX_ABAN_SLA, filter));
		}

		/// <summary>
		/// Creates an instance of QueryInteractionsAbandonedByAgent with a specific agent ID, time window and
		/// with a filter on interactions abandoned after the agent agreement level.
		/// Note: The timeWindow argument is assumed to be minutes.
		/// </summary>
		/// <param name="agentID">Agent ID.</param>
		/// <param name="timeWindow">Number of minutes to query.</param>
		/// <param name="afterSLA">Used to filter interactions abandoned after the service
		/// agreement level.  <see langword="true"/> if abandoned interactions for the service
		/// after the service's "Agreement Level". <see langword="false"/> if abandoned interactions
		/// for the service before and after the service's "Agreement Level".</param>
		[Obsolete("This constructor is deprecated. Use 'QueryInteractionsAbandonedByAgent(int agentID, QueryTimeWindow timeWindow, bool afterSLA)' instead.", true)]
		public QueryInteractionsAbandonedByAgent(int agentID, int timeWindow, bool afterSLA):base(10)
		{
			// 10 minutes becomes NMinutes of 10.
			QueryTimeWindow queryTimeWindow = new QueryTimeWindow(TimeWindow.NMinutes, timeWindow);
			// true becomes 1 and false becomes 0.
			int filter = (afterSLA?1:0);

			// The order is agent, window, then filter.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_AGENT, agentID)); 
			// This adds the wrapped minutes window.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_TIMEWINDOW, queryTimeWindow)); 
			// The SLA filter is added last.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_INTX_ABAN_SLA, filter));
		}

		/// <summary>
		/// Creates an instance of QueryInteractionsAbandonedByAgent with a specific agent ID, time window and
		/// with a filter on interactions abandoned after the agent agreement level.
		/// </summary>
		/// <param name="agentID">Agent ID.</param>
		/// <param name="timeWindow">Time window with which to query.</param>
		/// <param name="afterSLA">Used to filter interactions abandoned after the service
		/// agreement level.  <see langword="true"/> if abandoned interactions for the service
		/// after the service's "Agreement Level". <see langword="false"/> if abandoned interactions
		/// for the service before and after the service's "Agreement Level".</param>
		[Obsolete("This is no longer a valid query.", true)]
		public QueryInteractionsAbandonedByAgent(int agentID, QueryTimeWindow timeWindow, bool afterSLA):base(10)
		{
			// true becomes 1 and false becomes 0; this constructor is marked as no longer a valid
			// query.
			int filter = (afterSLA?1:0);

			// The order is agent, window, then filter.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_AGENT, agentID)); 
			// The caller's window is added as given.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_TIMEWINDOW, timeWindow)); 
			// The SLA filter is added last.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_INTX_ABAN_SLA, filter));
		}
	}
}
