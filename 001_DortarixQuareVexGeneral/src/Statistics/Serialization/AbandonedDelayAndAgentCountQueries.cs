/*
 * Builds typed statistics queries. Each class derives from StatisticsQuery, passes one query type
 * to the base constructor, then appends StatisticsQueryCriteria entries to the CriteriaList that
 * the base constructor has already created. Each criterion pairs a criteria type, cast to int,
 * with a value. Identifiers are stored as ints, enum settings such as ServiceTimeFormula or
 * ServiceType as their int values, and time windows as QueryTimeWindow objects. The
 * abandoned-delay classes differ only in whether the query is scoped by service, agent or site.
 * The agent-count classes choose between available, logged and ready counts. All types carry
 * Obsolete with the error flag set, so non-obsolete code that references them fails to compile.
 */
using System;

namespace Dortarix.QuareVex.General.Statistics.Serialization {
  #region Advanced Queries

  /// <summary>
  /// Abandoned-delay query scoped by service. Each constructor that takes a service ID appends the
  /// ServiceID criterion first, then the time window, then the formula, whenever those are given.
  /// </summary>
  [Serializable()]
  [Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
  public class QueryAbandonedDelayTime : StatisticsQuery {

      /// <summary>
      /// Adds no criteria, so the list the base constructor created stays empty and only the query
      /// type is set.
      /// </summary>
      public QueryAbandonedDelayTime()
          : base(StatisticsQueryType.StatisticsQueryType_AbandonedDelayTime) {
      }

      public QueryAbandonedDelayTime(int serviceID)
          : base(StatisticsQueryType.StatisticsQueryType_AbandonedDelayTime) {
      // The service ID is stored as a plain int value in its criterion.
      CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryCriteriaTypes.StatisticsQueryCriteriaType_ServiceID, serviceID));
    }

    /// <summary>
    /// Int-window overload. The count is wrapped in a QueryTimeWindow of kind NMinutes, so
    /// timeWindow 15 becomes Type NMinutes, Value 15, Value1 -1, the -1 coming from the
    /// two-argument QueryTimeWindow constructor.
    /// </summary>
    [Obsolete("This constructor is deprecated. Use 'QueryAbandonedDelayTime(int serviceID, QueryTimeWindow timeWindow)' instead.", true)]
        public QueryAbandonedDelayTime(int serviceID, int timeWindow)
            : base(StatisticsQueryType.StatisticsQueryType_AbandonedDelayTime)
        {
      QueryTimeWindow tw = new QueryTimeWindow(TimeWindow.NMinutes, timeWindow);
      CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryCriteriaTypes.StatisticsQueryCriteriaType_ServiceID, serviceID));
      // The window criterion carries the QueryTimeWindow object itself rather than an int, unlike
      // the ID and formula criteria.
      CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryCriteriaTypes.StatisticsQueryCriteriaType_TimeWindow, tw));
    }

    /// <summary>
    /// Preferred window form. The caller's QueryTimeWindow is passed on as given, and no check of
    /// its kind or values is made here.
    /// </summary>
    public QueryAbandonedDelayTime(int serviceID, QueryTimeWindow timeWindow)
      : base(StatisticsQueryType.StatisticsQueryType_AbandonedDelayTime) {
      CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryCriteriaTypes.StatisticsQueryCriteriaType_ServiceID, serviceID));
      CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryCriteriaTypes.StatisticsQueryCriteriaType_TimeWindow, timeWindow));
    }

    /// <summary>
    /// Formula-only overload, so no time window criterion is added.
    /// </summary>
    public QueryAbandonedDelayTime(int serviceID, ServiceTimeFormula serviceTimeFormula)
      : base(StatisticsQueryType.StatisticsQueryType_AbandonedDelayTime) {
      CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryCriteriaTypes.StatisticsQueryCriteriaType_ServiceID, serviceID));
      // The enum is cast to int, so the criterion holds its numeric value rather than the enum
      // itself.
      CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryCriteriaTypes.StatisticsQueryCriteriaType_ServiceTimeFormula, (int)serviceTimeFormula));
    }

    /// <summary>
    /// Uses the same NMinutes wrapping as the two-argument int overload, then appends the formula
    /// criterion after the window.
    /// </summary>
    [Obsolete("This constructor is deprecated. Use 'QueryAbandonedDelayTime(int serviceID, QueryTimeWindow timeWindow, ServiceTimeFormula serviceTimeFormula)' instead.", true)]
    public QueryAbandonedDelayTime(int serviceID, int timeWindow, ServiceTimeFormula serviceTimeFormula)
        : base(StatisticsQueryType.StatisticsQueryType_AbandonedDelayTime)
    {
      QueryTimeWindow tw = new QueryTimeWindow(TimeWindow.NMinutes, timeWindow);
      CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryCriteriaTypes.StatisticsQueryCriteriaType_ServiceID, serviceID));
      CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryCriteriaTypes.StatisticsQueryCriteriaType_TimeWindow, tw));
      CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryCriteriaTypes.StatisticsQueryCriteriaType_ServiceTimeFormula, (int)serviceTimeFormula));
    }

    /// <summary>
    /// Full form, with service, window and formula criteria appended in that order.
    /// </summary>
    public QueryAbandonedDelayTime(int serviceID, QueryTimeWindow timeWindow, ServiceTimeFormula serviceTimeFormula)
      : base(StatisticsQueryType.StatisticsQueryType_AbandonedDelayTime) {
      CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryCriteriaTypes.StatisticsQueryCriteriaType_ServiceID, serviceID));
      CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryCriteriaTypes.StatisticsQueryCriteriaType_TimeWindow, timeWindow));
      CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryCriteriaTypes.StatisticsQueryCriteriaType_ServiceTimeFormula, (int)serviceTimeFormula));
    }
  }

  /// <summary>
  /// Same abandoned-delay query type as QueryAbandonedDelayTime, but scoped by an AgentID criterion
  /// instead of ServiceID. Unlike that class, there is no parameterless constructor here.
  /// </summary>
  [Serializable()]
  [Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
  public class QueryAbandonedDelayTimeByAgent : StatisticsQuery {

      /// <summary>
      /// Agent only, so the query carries a single criterion.
      /// </summary>
      public QueryAbandonedDelayTimeByAgent(int agentID)
          : base(StatisticsQueryType.StatisticsQueryType_AbandonedDelayTime) {
      CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryCriteriaTypes.StatisticsQueryCriteriaType_AgentID, agentID));
    }

    /// <summary>
    /// Turns the int into an NMinutes QueryTimeWindow exactly as the service-scoped class does. For
    /// example, 30 gives Value 30 and Value1 -1.
    /// </summary>
    [Obsolete("This constructor is deprecated. Use 'QueryAbandonedDelayTimeByAgent(int agentID, QueryTimeWindow timeWindow)' instead.", true)]
        public QueryAbandonedDelayTimeByAgent(int agentID, int timeWindow)
            : base(StatisticsQueryType.StatisticsQueryType_AbandonedDelayTime)
        {
      QueryTimeWindow tw = new QueryTimeWindow(TimeWindow.NMinutes, timeWindow);
      CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryCriteriaTypes.StatisticsQueryCriteriaType_AgentID, agentID));
      CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryCriteriaTypes.StatisticsQueryCriteriaType_TimeWindow, tw));
    }

        /// <summary>
        /// Agent first, then the caller-built window.
        /// </summary>
        public QueryAbandonedDelayTimeByAgent(int agentID, QueryTimeWindow timeWindow)
            : base(StatisticsQueryType.StatisticsQueryType_AbandonedDelayTime)
        {
      CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryCriteriaTypes.StatisticsQueryCriteriaType_AgentID, agentID));
      CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryCriteriaTypes.StatisticsQueryCriteriaType_TimeWindow, timeWindow));
    }

        /// <summary>
        /// Agent and formula only, with no window criterion.
        /// </summary>
        public QueryAbandonedDelayTimeByAgent(int agentID, ServiceTimeFormula serviceTimeFormula)
            : base(StatisticsQueryType.StatisticsQueryType_AbandonedDelayTime)
        {
      CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryCriteriaTypes.StatisticsQueryCriteriaType_AgentID, agentID));
      CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryCriteriaTypes.StatisticsQueryCriteriaType_ServiceTimeFormula, (int)serviceTimeFormula));
    }

    /// <summary>
    /// Agent, then the NMinutes window built from the int, then the formula.
    /// </summary>
    [Obsolete("This constructor is deprecated. Use 'QueryAbandonedDelayTimeByAgent(int agentID, QueryTimeWindow timeWindow)' instead.", true)]
        public QueryAbandonedDelayTimeByAgent(int agentID, int timeWindow, ServiceTimeFormula serviceTimeFormula)
            : base(StatisticsQueryType.StatisticsQueryType_AbandonedDelayTime)
        {
      QueryTimeWindow tw = new QueryTimeWindow(TimeWindow.NMinutes, timeWindow);
      CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryCriteriaTypes.StatisticsQueryCriteriaType_AgentID, agentID));
      CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryCriteriaTypes.StatisticsQueryCriteriaType_TimeWindow, tw));
      CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryCriteriaTypes.StatisticsQueryCriteriaType_ServiceTimeFormula, (int)serviceTimeFormula));
    }

        /// <summary>
        /// Agent, window and formula, each stored as its own criterion.
        /// </summary>
        public QueryAbandonedDelayTimeByAgent(int agentID, QueryTimeWindow timeWindow, ServiceTimeFormula serviceTimeFormula)
            : base(StatisticsQueryType.StatisticsQueryType_AbandonedDelayTime)
        {
      CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryCriteriaTypes.StatisticsQueryCriteriaType_AgentID, agentID));
      CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryCriteriaTypes.StatisticsQueryCriteriaType_TimeWindow, timeWindow));
      CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryCriteriaTypes.StatisticsQueryCriteriaType_ServiceTimeFormula, (int)serviceTimeFormula));
    }
  }
  #endregion

  #region AbandonedDelayTime

  /// <summary>
  /// Abandoned-delay query scoped by site and optionally narrowed by a service or an agent. Every
  /// constructor starts with the SiteID criterion.
  /// </summary>
  [Serializable()]
  [Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
  public class QuerySiteAbandonedDelayTime : StatisticsQuery {

      /// <summary>
      /// Site only, with one criterion.
      /// </summary>
      public QuerySiteAbandonedDelayTime(int siteID)
          : base(StatisticsQueryType.StatisticsQueryType_AbandonedDelayTime) {
      CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryCriteriaTypes.StatisticsQueryCriteriaType_SiteID, siteID));
    }

        /// <summary>
        /// Site, then the caller's window.
        /// </summary>
        public QuerySiteAbandonedDelayTime(int siteID, QueryTimeWindow timeWindow)
            : base(StatisticsQueryType.StatisticsQueryType_AbandonedDelayTime)
        {
      CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryCriteriaTypes.StatisticsQueryCriteriaType_SiteID, siteID));
      CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryCriteriaTypes.StatisticsQueryCriteriaType_TimeWindow, timeWindow));
    }

        /// <summary>
        /// Site and formula, with no window.
        /// </summary>
        public QuerySiteAbandonedDelayTime(int siteID, ServiceTimeFormula serviceTimeFormula)
            : base(StatisticsQueryType.StatisticsQueryType_AbandonedDelayTime)
        {
      CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryCriteriaTypes.StatisticsQueryCriteriaType_SiteID, siteID));
      CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryCriteriaTypes.StatisticsQueryCriteriaType_ServiceTimeFormula, (int)serviceTimeFormula));
    }

        /// <summary>
        /// Site, window and formula, in that order.
        /// </summary>
        public QuerySiteAbandonedDelayTime(int siteID, QueryTimeWindow timeWindow, ServiceTimeFormula serviceTimeFormula)
            : base(StatisticsQueryType.StatisticsQueryType_AbandonedDelayTime)
        {
      CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryCriteriaTypes.StatisticsQueryCriteriaType_SiteID, siteID));
      CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryCriteriaTypes.StatisticsQueryCriteriaType_TimeWindow, timeWindow));
      CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryCriteriaTypes.StatisticsQueryCriteriaType_ServiceTimeFormula, (int)serviceTimeFormula));
    }

    /// <summary>
    /// An int placed after siteID and before the window is taken as a service ID. In the agent
    /// overloads further down, the int comes after the window instead.
    /// </summary>
    public QuerySiteAbandonedDelayTime(int siteID, int serviceID, QueryTimeWindow timeWindow)
      : base(StatisticsQueryType.StatisticsQueryType_AbandonedDelayTime) {
      CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryCriteriaTypes.StatisticsQueryCriteriaType_SiteID, siteID));
      CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryCriteriaTypes.StatisticsQueryCriteriaType_ServiceID, serviceID));
      CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryCriteriaTypes.StatisticsQueryCriteriaType_TimeWindow, timeWindow));
    }

    /// <summary>
    /// Four criteria: site, service, window, formula.
    /// </summary>
    public QuerySiteAbandonedDelayTime(int siteID, int serviceID, QueryTimeWindow timeWindow, ServiceTimeFormula serviceTimeFormula)
      : base(StatisticsQueryType.StatisticsQueryType_AbandonedDelayTime) {
      CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryCriteriaTypes.StatisticsQueryCriteriaType_SiteID, siteID));
      CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryCriteriaTypes.StatisticsQueryCriteriaType_ServiceID, serviceID));
      CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryCriteriaTypes.StatisticsQueryCriteriaType_TimeWindow, timeWindow));
      CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryCriteriaTypes.StatisticsQueryCriteriaType_ServiceTimeFormula, (int)serviceTimeFormula));
    }

    // For agents

        public QuerySiteAbandonedDelayTime(int siteID, QueryTimeWindow timeWindow, int agentID)
            : base(StatisticsQueryType.StatisticsQueryType_AbandonedDelayTime)
        {
      // The overload is chosen by argument order. A call (siteID, window, 42) adds AgentID 42,
      // whereas (siteID, 42, window) would add ServiceID 42. Here the agent criterion is appended
      // after the window.
      CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryCriteriaTypes.StatisticsQueryCriteriaType_SiteID, siteID));
      CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryCriteriaTypes.StatisticsQueryCriteriaType_TimeWindow, timeWindow));
      CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryCriteriaTypes.StatisticsQueryCriteriaType_AgentID, agentID));
    }

    /// <summary>
    /// Site, window, agent, then formula, so the agent criterion sits third.
    /// </summary>
    public QuerySiteAbandonedDelayTime(int siteID, QueryTimeWindow timeWindow, int agentID, ServiceTimeFormula serviceTimeFormula)
      : base(StatisticsQueryType.StatisticsQueryType_AbandonedDelayTime) {
      CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryCriteriaTypes.StatisticsQueryCriteriaType_SiteID, siteID));
      CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryCriteriaTypes.StatisticsQueryCriteriaType_TimeWindow, timeWindow));
      CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryCriteriaTypes.StatisticsQueryCriteriaType_AgentID, agentID));
      CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryCriteriaTypes.StatisticsQueryCriteriaType_ServiceTimeFormula, (int)serviceTimeFormula));
    }
  }
  #endregion

  #region AgentsAvailable

  /// <summary>
  /// Count of available agents. Each constructor adds exactly one criterion, so a query is scoped
  /// by service ID, service type or service type formula, never by a combination.
  /// </summary>
  [Serializable()]
  [Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
  public class QueryAgentsAvailable : StatisticsQuery {

      public QueryAgentsAvailable(int serviceID)
          : base(StatisticsQueryType.StatisticsQueryType_AgentsAvailable) {
      // Service ID stored as an int.
      CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryCriteriaTypes.StatisticsQueryCriteriaType_ServiceID, serviceID));
    }

        /// <summary>
        /// The ServiceType criterion holds the enum's int value.
        /// </summary>
        public QueryAgentsAvailable(ServiceType serviceType)
            : base(StatisticsQueryType.StatisticsQueryType_AgentsAvailable)
        {
      CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryCriteriaTypes.StatisticsQueryCriteriaType_ServiceType, (int)serviceType));
    }

        /// <summary>
        /// ServiceTypeFormula is filed under its own criteria type, separate from ServiceType.
        /// </summary>
        public QueryAgentsAvailable(ServiceTypeFormula serviceTypeFormula)
            : base(StatisticsQueryType.StatisticsQueryType_AgentsAvailable)
        {
      CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryCriteriaTypes.StatisticsQueryCriteriaType_ServiceTypeFormula, (int)serviceTypeFormula));
    }
  }

  /// <summary>
  /// Available-agent count for one team, through a single TeamID criterion.
  /// </summary>
  [Serializable()]
  [Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
  public class QueryTeamAgentsAvailable : StatisticsQuery {

    public QueryTeamAgentsAvailable(int teamID)
      : base(StatisticsQueryType.StatisticsQueryType_AgentsAvailable) {
      CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryCriteriaTypes.StatisticsQueryCriteriaType_TeamID, teamID));
    }
  }

  /// <summary>
  /// Available-agent count for one site, through a single SiteID criterion.
  /// </summary>
  [Serializable()]
  [Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
  public class QuerySiteAgentsAvailable : StatisticsQuery {

    public QuerySiteAgentsAvailable(int siteID)
      : base(StatisticsQueryType.StatisticsQueryType_AgentsAvailable) {
      CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryCriteriaTypes.StatisticsQueryCriteriaType_SiteID, siteID));
    }
  }
  #endregion

  #region Agents Logged

  /// <summary>
  /// Count of logged agents. Unlike the available and ready classes, it also has a parameterless
  /// form.
  /// </summary>
  [Serializable()]
  [Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
  public class QueryAgentsLogged : StatisticsQuery {

    /// <summary>
    /// Adds no criteria, so only the AgentsLogged query type is set.
    /// </summary>
    public QueryAgentsLogged()
      : base(StatisticsQueryType.StatisticsQueryType_AgentsLogged) {
    }

    public QueryAgentsLogged(int serviceID)
      : base(StatisticsQueryType.StatisticsQueryType_AgentsLogged) {
      CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryCriteriaTypes.StatisticsQueryCriteriaType_ServiceID, serviceID));
    }

    /// <summary>
    /// Enum stored as its int value, as in QueryAgentsAvailable.
    /// </summary>
    public QueryAgentsLogged(ServiceType serviceType)
      : base(StatisticsQueryType.StatisticsQueryType_AgentsLogged) {
      CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryCriteriaTypes.StatisticsQueryCriteriaType_ServiceType, (int)serviceType));
    }

    public QueryAgentsLogged(ServiceTypeFormula serviceTypeFormula)
      : base(StatisticsQueryType.StatisticsQueryType_AgentsLogged) {
      CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryCriteriaTypes.StatisticsQueryCriteriaType_ServiceTypeFormula, (int)serviceTypeFormula));
    }
  }

  /// <summary>
  /// Logged-agent count for one team.
  /// </summary>
  [Serializable()]
  [Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
  public class QueryTeamAgentsLogged : StatisticsQuery {

    public QueryTeamAgentsLogged(int teamID)
      : base(StatisticsQueryType.StatisticsQueryType_AgentsLogged) {
      CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryCriteriaTypes.StatisticsQueryCriteriaType_TeamID, teamID));
    }
  }

  /// <summary>
  /// Logged-agent count for one site.
  /// </summary>
  [Serializable()]
  [Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
  public class QuerySiteAgentsLogged : StatisticsQuery {

    public QuerySiteAgentsLogged(int siteID)
      : base(StatisticsQueryType.StatisticsQueryType_AgentsLogged) {
      CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryCriteriaTypes.StatisticsQueryCriteriaType_SiteID, siteID));
    }
  }
  #endregion

  #region Agents ready

  /// <summary>
  /// Ready-agent count, with the same single-criterion choices as QueryAgentsAvailable: service ID,
  /// service type or formula.
  /// </summary>
  [Serializable()]
  [Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
  public class QueryAgentsReady : StatisticsQuery {

      public QueryAgentsReady(int serviceID)
          : base(StatisticsQueryType.StatisticsQueryType_AgentsReady) {
      CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryCriteriaTypes.StatisticsQueryCriteriaType_ServiceID, serviceID));
    }
    
        public QueryAgentsReady(ServiceType serviceType)
            : base(StatisticsQueryType.StatisticsQueryType_AgentsReady)
        {
      CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryCriteriaTypes.StatisticsQueryCriteriaType_ServiceType, (int)serviceType));
    }

        public QueryAgentsReady(ServiceTypeFormula serviceTypeFormula)
            : base(StatisticsQueryType.StatisticsQueryType_AgentsReady)
        {
      CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryCriteriaTypes.StatisticsQueryCriteriaType_ServiceTypeFormula, (int)serviceTypeFormula));
    }
  }

  /// <summary>
  /// Ready-agent count by team, optionally narrowed to one service.
  /// </summary>
  [Serializable()]
  [Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
  public class QueryTeamAgentsReady : StatisticsQuery {

      public QueryTeamAgentsReady(int teamID)
          : base(StatisticsQueryType.StatisticsQueryType_AgentsReady) {
      CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryCriteriaTypes.StatisticsQueryCriteriaType_TeamID, teamID));
    }

    /// <summary>
    /// Team criterion first, then service.
    /// </summary>
    public QueryTeamAgentsReady(int teamID, int serviceID)
      : base(StatisticsQueryType.StatisticsQueryType_AgentsReady) {
      CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryCriteriaTypes.StatisticsQueryCriteriaType_TeamID, teamID));
      CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryCriteriaTypes.StatisticsQueryCriteriaType_ServiceID, serviceID));
    }
  }

  /// <summary>
  /// Ready-agent count for one site.
  /// </summary>
  [Serializable()]
  [Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
  public class QuerySiteAgentsReady : StatisticsQuery {

      public QuerySiteAgentsReady(int siteID)
          : base(StatisticsQueryType.StatisticsQueryType_AgentsReady) {
      CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryCriteriaTypes.StatisticsQueryCriteriaType_SiteID, siteID));
    }
  }

  #endregion

}
