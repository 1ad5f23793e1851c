namespace Dortarix.QuareVex.General.Statistics.Serialization
{
	using System;

	/// <summary>
	/// Represents queries to the Statistics service of type agent interactions handled.
	/// </summary>
	[Serializable]
	[Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
	public class QueryInteractionsHandledByAgent : StatisticsQuery
	{
		/// <summary>
		/// Creates an instance of QueryInteractionsHandledByAgent.
		/// </summary>
		/// <param name="agentID">Agent ID.</param>
		public QueryInteractionsHandledByAgent(int agentID):base(9)
		{
			// The query shares type 9 with the service handled query; the agent criterion sets it
			// apart.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_AGENT, agentID));
		}

		/// <summary>
		/// Creates an instance of QueryInteractionsHandledByAgent with a specific agent ID and time window.
		/// Note: The timeWindow argument is assumed to be minutes.
		/// </summary>
		/// <param name="agentID">Agent ID.</param>
		/// <param name="timeWindow">Number of minutes to query.</param>
		[Obsolete("This constructor is deprecated. Use 'QueryInteractionsHandledByAgent(int agentID, QueryTimeWindow timeWindow)' instead.", true)]
		public QueryInteractionsHandledByAgent(int agentID, int timeWindow):base(9)
		{
			// The integer is taken as minutes, so 15 becomes NMinutes of 15.
			QueryTimeWindow queryTimeWindow = new QueryTimeWindow(TimeWindow.NMinutes, timeWindow);

			// The agent is added first, then the window.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_AGENT, agentID)); 
			// This adds the wrapped window.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_TIMEWINDOW, queryTimeWindow)); 
		}

		/// <summary>
		/// Creates an instance of QueryInteractionsHandledByAgent with a specific agent ID and time window.
		/// </summary>
		/// <param name="agentID">Agent ID.</param>
		/// <param name="timeWindow">Time window with which to query.</param>
		public QueryInteractionsHandledByAgent(int agentID, QueryTimeWindow timeWindow):base(9)
		{
			// The agent is added first, then the window.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_AGENT, agentID)); 
			// The caller's window is added as given.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_TIMEWINDOW, timeWindow)); 
		}

		/// <summary>
		/// Creates an instance of QueryInteractionsHandledByAgent with a specific agent ID and minimum and maximum alerting seconds.
		/// </summary>
		/// <param name="agentID">Agent ID.</param>
		/// <param name="minAlertingSecs">Minimum number of alerting seconds to include in the query.</param>
		/// <param name="maxAlertingSecs">Maximum number of alerting seconds to include in the query.</param>
		public QueryInteractionsHandledByAgent(int agentID, int minAlertingSecs, int maxAlertingSecs):base(9)
		{
			// The agent comes first, then the alerting range with no window.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_AGENT, agentID)); 
			// The minimum is added before the maximum, unchecked.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_MIN_ALERTING_SECS, minAlertingSecs)); 
			// The maximum is added last.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_MAX_ALERTING_SECS, maxAlertingSecs)); 
		}

		/// <summary>
		/// Creates an instance of QueryInteractionsHandledByAgent with a specific agent ID and with a filter on interactions
		/// handled after the agent agreement level.
		/// </summary>
		/// <param name="agentID">Agent ID.</param>
		/// <param name="afterSLA">Used to filter interactions handled after the service
		/// agreement level.  <see langword="true"/> if handled interactions for the service
		/// after the service's "Agreement Level". <see langword="false"/> if handled interactions
		/// for the service before and after the service's "Agreement Level".</param>
		[Obsolete("This is no longer a valid query.", true)]
		public QueryInteractionsHandledByAgent(int agentID, bool afterSLA):base(9)
		{
			// true becomes 1 and false becomes 0; this constructor is marked as no longer a valid
			// query.
			int filter = (afterSLA?1:0);

			// The agent comes first, then the handled SLA filter.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_AGENT, agentID));
			// The service-level SLA criterion is used here, although it is keyed by agent.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_INTX_HANDLED_SLA, filter));
		}

		/// <summary>
		/// Creates an instance of QueryInteractionsHandledByAgent with a specific agent ID, time window,
		/// minimum and maximum alerting seconds.
		/// Note: The timeWindow argument is assumed to be minutes.
		/// </summary>
		/// <param name="agentID">Agent ID.</param>
		/// <param name="timeWindow">Number of minutes to query.</param>
		/// <param name="minAlertingSecs">Minimum number of alerting seconds to include in the query.</param>
		/// <param name="maxAlertingSecs">Maximum number of alerting seconds to include in the query.</param>
		[Obsolete("This constructor is deprecated. Use 'QueryInteractionsHandledByAgent(int agentID, QueryTimeWindow timeWindow, int minAlertingSecs, int maxAlertingSecs)' instead.", true)]
		public QueryInteractionsHandledByAgent(int agentID, int timeWindow, int minAlertingSecs, int maxAlertingSecs):base(9)
		{
			// The integer is taken as minutes, so 30 becomes NMinutes of 30.
			QueryTimeWindow queryTimeWindow = new QueryTimeWindow(TimeWindow.NMinutes, timeWindow);

			// The order is agent, window, minimum, then maximum.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_AGENT, agentID)); 
			// This adds the wrapped window.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_TIMEWINDOW, queryTimeWindow)); 
			// The minimum is passed on unchecked.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_MIN_ALERTING_SECS, minAlertingSecs)); 
			// The maximum is added last.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_MAX_ALERTING_SECS, maxAlertingSecs));
		}

		/// <summary>
		/// Creates an instance of QueryInteractionsHandledByAgent with a specific agent ID, time window,
		/// minimum and maximum alerting seconds.
		/// </summary>
		/// <param name="agentID">Agent ID.</param>
		/// <param name="timeWindow">Time window with which to query.</param>
		/// <param name="minAlertingSecs">Minimum number of alerting seconds to include in the query.</param>
		/// <param name="maxAlertingSecs">Maximum number of alerting seconds to include in the query.</param>
		public QueryInteractionsHandledByAgent(int agentID, QueryTimeWindow timeWindow, int minAlertingSecs, int maxAlertingSecs):base(9)
		{
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_AGENT, agentID)); 
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_TIMEWINDOW, timeWindow)); 
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_MIN_ALERTING_SECS, minAlertingSecs)); 
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_MAX_ALERTING_SECS, maxAlertingSecs));
		}

		/// <summary>
		/// Creates an instance of QueryInteractionsHandledByAgent with a specific agent ID, time window, and with a filter on interactions
		/// handled after the agent agreement level.
		/// </summary>
		/// <param name="agentID">Agent ID.</param>
		/// <param name="timeWindow">Number of minutes to query.</param>
		/// <param name="afterSLA">Used to filter interactions handled after the service
		/// agreement level.  <see langword="true"/> if handled interactions for the service
		/// after the service's "Agreement Level". <see langword="false"/> if handled interactions
		/// for the service before and after the service's "Agreement Level".</param>
		[Obsolete("This constructor is deprecated. Use 'QueryInteractionsHandledByAgent(int agentID, int timeWindow, bool afterSLA)' instead.", true)]
		public QueryInteractionsHandledByAgent(int agentID, int timeWindow, bool afterSLA):base(9)
		{
			// The integer is taken as minutes, so 10 becomes NMinutes of 10.
			QueryTimeWindow queryTimeWindow = new QueryTimeWindow(TimeWindow.NMinutes, timeWindow);
			// true becomes 1 and false becomes 0.
			int filter = (afterSLA?1:0);

			// The order is agent, window, then filter.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_AGENT, agentID)); 
			// This adds the wrapped window.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_TIMEWINDOW, queryTimeWindow)); 
			// The SLA filter is added last.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_INTX_HANDLED_SLA, filter));
		}

		/// <summary>
		/// Creates an instance of QueryInteractionsHandledByAgent with a specific agent ID, time window, and with a filter on interactions
		/// handled after the agent agreement level.
		/// </summary>
		/// <param name="agentID">Agent ID.</param>
		/// <param name="timeWindow">Time window with which to query.</param>
		/// <param name="afterSLA">Used to filter interactions handled after the service
		/// agreement level.  <see langword="true"/> if handled interactions for the service
		/// after the service's "Agreement Level". <see langword="false"/> if handled interactions
		/// for the service before and after the service's "Agreement Level".</param>
		[Obsolete("This constructor is deprecated. Use 'QueryInteractionsHandledByAgent(int agentID, QueryTimeWindow timeWindow, bool afterSLA)' instead.", true)]
		public QueryInteractionsHandledByAgent(int agentID, QueryTimeWindow timeWindow, bool afterSLA):base(9)
		{
			// true becomes 1 and false becomes 0.
			int filter = (afterSLA?1:0);

			// The order is agent, window, then filter.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_AGENT, agentID)); 
			// The caller's window is added as given.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_TIMEWINDOW, timeWindow)); 
			// The SLA filter is added last.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_INTX_HANDLED_SLA, filter));
		}
	}
}
