namespace Dortarix.QuareVex.General.Statistics.Serialization
{
	using System;

	/// <summary>
	/// Represents queries to the Statistics service of type agent login time.
	/// </summary>
	[Serializable]
	[Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
	public class QueryLoginTimeByAgent : StatisticsQuery
	{
		/// <summary>
		/// Creates an instance of QueryLoginTimeByAgent.
		/// </summary>
		public QueryLoginTimeByAgent():base(22) { }
	
		/// <summary>
		/// Creates an instance of QueryLoginTimeByAgent with a specific agent ID.
		/// </summary>
		/// <param name="agentID">Agent ID.</param>
		public QueryLoginTimeByAgent(int agentID):base(22)
		{
			// The query shares type 22 with the service login-time query; the agent criterion sets
			// it apart.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_AGENT, agentID));
		}

		/// <summary>
		/// Creates an instance of QueryLoginTimeByAgent with a specific agent ID and time window.
		/// Note: The timeWindow argument is assumed to be minutes.
		/// </summary>
		/// <param name="agentID">Agent ID.</param>
		/// <param name="timeWindow">Number of minutes to query.</param>
		[Obsolete("This constructor is deprecated. Use 'QueryLoginTimeByAgent(int agentID, QueryTimeWindow timeWindow)' instead.", true)]
		public QueryLoginTimeByAgent(int agentID, int timeWindow):base(22)
		{
			// The integer is taken as minutes, so 480 becomes NMinutes of 480.
			QueryTimeWindow queryTimeWindow = new QueryTimeWindow(TimeWindow.NMinutes, timeWindow);

			// The agent is added first, then the window.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_AGENT, agentID)); 
			// This adds the wrapped window.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_TIMEWINDOW, queryTimeWindow)); 
		}

		/// <summary>
		/// Creates an instance of QueryLoginTimeByAgent with a specific agent ID and time window.
		/// </summary>
		/// <param name="agentID">Agent ID.</param>
		/// <param name="timeWindow">Time window with which to query.</param>
		public QueryLoginTimeByAgent(int agentID, QueryTimeWindow timeWindow):base(22)
		{
			// The agent is added first, then the window.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_AGENT, agentID)); 
			// The caller's window is added as given.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_TIMEWINDOW, timeWindow)); 
		}

		/// <summary>
		/// Creates an instance of QueryLoginTimeByAgent with a specified agent ID and service time formula.
		/// </summary>
		/// <param name="agentID">Agent ID.</param>
		/// <param name="serviceTimeFormula">The service time formula.</param>
		public QueryLoginTimeByAgent(int agentID, ServiceTimeFormula serviceTimeFormula):base(22)
		{
			// The agent comes first, then the formula, with no window.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_AGENT, agentID));
			// The formula enum is stored as its integer value.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_FORUMLA_USED, (int)serviceTimeFormula));
		}

		/// <summary>
		/// Creates an instance of QueryLoginTimeByAgent with a specific agent ID, time window and definition.
		/// Note: The timeWindow argument is assumed to be minutes.
		/// </summary>
		/// <param name="agentID">Agent ID.</param>
		/// <param name="timeWindow">Number of minutes to query.</param>
		/// <param name="serviceTimeFormula">Service totals to retieve.</param>
		[Obsolete("This constructor is deprecated. Use 'QueryLoginTimeByAgent(int agentID, QueryTimeWindow timeWindow, ServiceTimeFormula serviceTimeFormula)' instead.", true)]
		public QueryLoginTimeByAgent(int agentID, int timeWindow, ServiceTimeFormula serviceTimeFormula):base(22)
		{
			// The integer is taken as minutes, so 60 becomes NMinutes of 60.
			QueryTimeWindow queryTimeWindow = new QueryTimeWindow(TimeWindow.NMinutes, timeWindow);

			// The order is agent, window, then formula.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_AGENT, agentID)); 
			// This adds the wrapped window.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_TIMEWINDOW, queryTimeWindow));
			// The formula is added last as its integer value.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_FORUMLA_USED, (int)serviceTimeFormula));
		}

		/// <summary>
		/// Creates an instance of QueryLoginTimeByAgent with a specified agent ID, time window and service time formula.
		/// </summary>
		/// <param name="agentID">Agent ID.</param>
		/// <param name="timeWindow">Time window with which to query.</param>
		/// <param name="serviceTimeFormula">The service time formula.</param>
		public QueryLoginTimeByAgent(int agentID, QueryTimeWindow timeWindow, ServiceTimeFormula serviceTimeFormula):base(22)
		{
			// The order is agent, window, then formula.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_AGENT, agentID)); 
			// The caller's window is added as given.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_TIMEWINDOW, timeWindow));
			// The formula is added last as its integer value.
			this.CriteriaList.Add(new StatisticsQueryCriteria((int)StatSigCriteriaType.SIGCRIT_FORUMLA_USED, (int)serviceTimeFormula));
		}
	}
}
