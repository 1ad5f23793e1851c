/*
 * Builds the request objects for the statistics queries. Each class derives from StatisticsQuery,
 * passes one query-kind code to the base constructor and then appends typed
 * StatisticsQueryCriteria entries to the inherited CriteriaList from its constructor arguments.
 * Everything happens in constructors: the base call runs first, then each Add appends one pair of
 * a criterion-type code and a value, in source order. Enum arguments are cast to int before
 * storage, while time windows and the service-ID list are stored as objects. Legacy int overloads
 * turn a minute count into a QueryTimeWindow of kind NMinutes, and every class carries Obsolete
 * with its error flag set, so source references to them fail to compile.
 */
using System;
using System.Collections.Generic;


namespace Dortarix.QuareVex.General.Statistics.Serialization {
	/// <summary>
	/// Query of kind AgentsNotReady narrowed by exactly one service selector: a service ID, a
	/// ServiceType or a ServiceTypeFormula. Obsolete's second argument is true, so referencing this
	/// type from compiled source is an error rather than a warning. Serializable means the fields
	/// held through the base, including each criterion value, must also be serializable for binary
	/// serialization to succeed.
	/// </summary>
	[Serializable]
    [Obsolete( "This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true )]
    public class QueryAgentsNotReady : StatisticsQuery {
		/// <summary>
		/// The ID is stored as given, with no range check, so zero or negative IDs pass through
		/// unchanged as the criterion value.
		/// </summary>
		public QueryAgentsNotReady( int serviceID )
			: base( (int) StatisticsQueryType.AgentsNotReady ) {
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceID, serviceID ) );
		}

		public QueryAgentsNotReady( ServiceType serviceType )
			: base( (int) StatisticsQueryType.AgentsNotReady ) {
			// The enum is cast to its underlying int, so the stored pair holds a number, not a
			// name; renumbering ServiceType members changes the stored value for the same
			// argument.
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceType, (int) serviceType ) );
		}

		public QueryAgentsNotReady( ServiceTypeFormula serviceTypeFormula )
			: base( (int) StatisticsQueryType.AgentsNotReady ) {
			// Also stored as an int; the criterion type ServiceTypeFormula, not ServiceType, is
			// the only part of the pair that tells this number apart from a ServiceType value.
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceTypeFormula, (int) serviceTypeFormula ) );
		}
	}

	/// <summary>
	/// Uses the same AgentsNotReady kind as QueryAgentsNotReady and differs only by filtering on
	/// TeamID. The kind alone therefore does not show which class built a query; only the criteria
	/// do.
	/// </summary>
	[Serializable]
    [Obsolete( "This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true )]
    public class QueryTeamAgentsNotReady : StatisticsQuery {
		public QueryTeamAgentsNotReady( int teamID )
			: base( (int) StatisticsQueryType.AgentsNotReady ) {
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.TeamID, teamID ) );
		}

		/// <summary>
		/// TeamID is appended before ServiceID. For example, teamID 4 and serviceID 9 leave the
		/// list ending with [(TeamID, 4), (ServiceID, 9)].
		/// </summary>
		public QueryTeamAgentsNotReady( int teamID, int serviceID )
			: base( (int) StatisticsQueryType.AgentsNotReady ) {
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.TeamID, teamID ) );
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceID, serviceID ) );
		}
	}

	/// <summary>
	/// Site-level form of the not-ready query: same AgentsNotReady kind, with one SiteID criterion.
	/// </summary>
	[Serializable]
    [Obsolete( "This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true )]
    public class QuerySiteAgentsNotReady : StatisticsQuery {
		public QuerySiteAgentsNotReady( int siteID )
			: base( (int) StatisticsQueryType.AgentsNotReady ) {
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.SiteID, siteID ) );
		}
	}

	/// <summary>
	/// Query of kind AgentsStateCount. In all four overloads a service selector is added first and
	/// the State criterion second.
	/// </summary>
	[Serializable]
    [Obsolete( "This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true )]
    public class QueryAgentsStateCount : StatisticsQuery {
		/// <summary>
		/// state is a plain int, stored unchecked; nothing here restricts it to a known set of
		/// values.
		/// </summary>
		public QueryAgentsStateCount( int serviceID, int state )
			: base( (int) StatisticsQueryType.AgentsStateCount ) {
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceID, serviceID ) );
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.State, state ) );
		}

		public QueryAgentsStateCount( ServiceType serviceType, int state )
			: base( (int) StatisticsQueryType.AgentsStateCount ) {
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceType, (int) serviceType ) );
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.State, state ) );
		}

		public QueryAgentsStateCount( ServiceTypeFormula serviceTypeFormula, int state )
			: base( (int) StatisticsQueryType.AgentsStateCount ) {
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceTypeFormula, (int) serviceTypeFormula ) );
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.State, state ) );
		}

		/// <summary>
		/// The list object itself is stored under ServiceIDsList, not an int. An empty or null list
		/// is not rejected here. For binary serialization the passed instance must be serializable:
		/// List&lt;int&gt; is, but other IList implementations may not be.
		/// </summary>
		public QueryAgentsStateCount( IList<int> servicesList, int state )
			: base( (int) StatisticsQueryType.AgentsStateCount ) {
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceIDsList, servicesList ) );
			// State still comes after the selector, so the two-entry layout matches the other
			// overloads of this class.
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.State, state ) );
		}
	}

	/// <summary>
	/// Team form of AgentsStateCount: TeamID first, then State.
	/// </summary>
	[Serializable]
    [Obsolete( "This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true )]
    public class QueryTeamAgentsStateCount : StatisticsQuery {
		public QueryTeamAgentsStateCount( int teamID, int state )
			: base( (int) StatisticsQueryType.AgentsStateCount ) {
			// Same query kind as QueryAgentsStateCount. Only the TeamID criterion type separates
			// this query from a service-filtered one.
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.TeamID, teamID ) );
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.State, state ) );
		}
	}

	/// <summary>
	/// Site form of AgentsStateCount: SiteID first, then State.
	/// </summary>
	[Serializable]
    [Obsolete( "This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true )]
    public class QuerySiteAgentsStateCount : StatisticsQuery {
		public QuerySiteAgentsStateCount( int siteID, int state )
			: base( (int) StatisticsQueryType.AgentsStateCount ) {
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.SiteID, siteID ) );
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.State, state ) );
		}
	}

	/// <summary>
	/// Query of kind AlertingTime keyed by service, with an optional time window and service-time
	/// formula. Each QueryTimeWindow overload has a matching int-minutes overload marked obsolete
	/// as an error.
	/// </summary>
	[Serializable]
    [Obsolete( "This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true )]
    public class QueryAlertingTime : StatisticsQuery {
		/// <summary>
		/// Adds no criteria of its own, so the query carries only the AlertingTime kind plus
		/// whatever the base constructor sets up.
		/// </summary>
		public QueryAlertingTime( )
			: base( (int) StatisticsQueryType.AlertingTime ) {
		}

		public QueryAlertingTime( int serviceID )
			: base( (int) StatisticsQueryType.AlertingTime ) {
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceID, serviceID ) );
		}

		/// <summary>
		/// The int is read as a number of minutes. Because this constructor is obsolete with error
		/// set, calls to it do not compile.
		/// </summary>
		[Obsolete( "This constructor is deprecated. Use 'QueryAlertingTime(int serviceID, QueryTimeWindow timeWindow)' instead.", true )]
		public QueryAlertingTime( int serviceID, int timeWindow )
			: base( (int) StatisticsQueryType.AlertingTime ) {
			// Wraps the minute count. For example, timeWindow 30 becomes new
			// QueryTimeWindow(TimeWindow.NMinutes, 30), so the stored TimeWindow criterion has the
			// same object shape as one from the QueryTimeWindow overload.
			QueryTimeWindow qtw = new QueryTimeWindow( TimeWindow.NMinutes, timeWindow );
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceID, serviceID ) );
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.TimeWindow, qtw ) );
		}

		/// <summary>
		/// The caller's QueryTimeWindow instance is stored directly with no null check. It must be
		/// serializable for the whole query to serialize.
		/// </summary>
		public QueryAlertingTime( int serviceID, QueryTimeWindow timeWindow )
			: base( (int) StatisticsQueryType.AlertingTime ) {
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceID, serviceID ) );
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.TimeWindow, timeWindow ) );
		}

		/// <summary>
		/// Formula without a window: two criteria, ServiceID then the formula cast to int.
		/// </summary>
		public QueryAlertingTime( int serviceID, ServiceTimeFormula serviceTimeFormula )
			: base( (int) StatisticsQueryType.AlertingTime ) {
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceID, serviceID ) );
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceTimeFormula, (int) serviceTimeFormula ) );
		}

		[Obsolete( "This constructor is deprecated. Use 'QueryAlertingTime(int serviceID, QueryTimeWindow timeWindow, ServiceTimeFormula serviceTimeFormula)' instead.", true )]
		public QueryAlertingTime( int serviceID, int timeWindow, ServiceTimeFormula serviceTimeFormula )
			: base( (int) StatisticsQueryType.AlertingTime ) {
			// Order is ServiceID, TimeWindow, ServiceTimeFormula, the same layout the
			// QueryTimeWindow overload below produces.
			QueryTimeWindow qtw = new QueryTimeWindow( TimeWindow.NMinutes, timeWindow );
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceID, serviceID ) );
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.TimeWindow, qtw ) );
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceTimeFormula, (int) serviceTimeFormula ) );
		}

		/// <summary>
		/// Three criteria in the fixed order ServiceID, TimeWindow, ServiceTimeFormula. There is no
		/// argument checking, so a null timeWindow is stored as is.
		/// </summary>
		public QueryAlertingTime( int serviceID, QueryTimeWindow timeWindow, ServiceTimeFormula serviceTimeFormula )
			: base( (int) StatisticsQueryType.AlertingTime ) {
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceID, serviceID ) );
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.TimeWindow, timeWindow ) );
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceTimeFormula, (int) serviceTimeFormula ) );
		}
	}

	/// <summary>
	/// AlertingTime kind again, keyed by AgentID instead of ServiceID. The overloads mirror
	/// QueryAlertingTime except that there is no parameterless form, so every instance has at least
	/// the AgentID criterion.
	/// </summary>
	[Serializable]
    [Obsolete( "This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true )]
    public class QueryAlertingTimeByAgent : StatisticsQuery {
		/// <summary>
		/// One criterion only. The shared AlertingTime kind means the AgentID criterion type is
		/// what distinguishes an agent query from a service query.
		/// </summary>
		public QueryAlertingTimeByAgent( int agentID )
			: base( (int) StatisticsQueryType.AlertingTime ) {
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.AgentID, agentID ) );
		}

		[Obsolete( "This constructor is deprecated. Use 'QueryAlertingTimeByAgent(int agentID, QueryTimeWindow timeWindow)' instead.", true )]
		public QueryAlertingTimeByAgent( int agentID, int timeWindow )
			: base( (int) StatisticsQueryType.AlertingTime ) {
			// For example, agentID 12 and timeWindow 5 produce [(AgentID, 12), (TimeWindow,
			// NMinutes window of 5)].
			QueryTimeWindow qtw = new QueryTimeWindow( TimeWindow.NMinutes, timeWindow );
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.AgentID, agentID ) );
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.TimeWindow, qtw ) );
		}

		public QueryAlertingTimeByAgent( int agentID, QueryTimeWindow timeWindow )
			: base( (int) StatisticsQueryType.AlertingTime ) {
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.AgentID, agentID ) );
			// The window object passed in is stored directly after AgentID.
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.TimeWindow, timeWindow ) );
		}

		public QueryAlertingTimeByAgent( int agentID, ServiceTimeFormula serviceTimeFormula )
			: base( (int) StatisticsQueryType.AlertingTime ) {
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.AgentID, agentID ) );
			// The formula is cast to int and follows AgentID; no window criterion is added in this
			// overload.
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceTimeFormula, (int) serviceTimeFormula ) );
		}

		[Obsolete( "This constructor is deprecated. Use 'QueryAlertingTimeByAgent(int agentID, QueryTimeWindow timeWindow, ServiceTimeFormula serviceTimeFormula)' instead.", true )]
		public QueryAlertingTimeByAgent( int agentID, int timeWindow, ServiceTimeFormula serviceTimeFormula )
			: base( (int) StatisticsQueryType.AlertingTime ) {
			// Builds the NMinutes window first, then appends AgentID, TimeWindow and
			// ServiceTimeFormula in that order.
			QueryTimeWindow qtw = new QueryTimeWindow( TimeWindow.NMinutes, timeWindow );
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.AgentID, agentID ) );
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.TimeWindow, qtw ) );
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceTimeFormula, (int) serviceTimeFormula ) );
		}

		/// <summary>
		/// Same three-entry layout as the legacy overload above, with the caller's own window
		/// object in place of the converted minutes.
		/// </summary>
		public QueryAlertingTimeByAgent( int agentID, QueryTimeWindow timeWindow, ServiceTimeFormula serviceTimeFormula )
			: base( (int) StatisticsQueryType.AlertingTime ) {
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.AgentID, agentID ) );
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.TimeWindow, timeWindow ) );
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceTimeFormula, (int) serviceTimeFormula ) );
		}
	}

	/// <summary>
	/// AlertingTime filtered by both agent and service. In every overload AgentID is appended first
	/// and ServiceID second, before any window or formula.
	/// </summary>
	[Serializable]
    [Obsolete( "This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true )]
    public class QueryAlertingTimeByAgentAndService : StatisticsQuery {
		/// <summary>
		/// Two-criterion minimum: AgentID then ServiceID.
		/// </summary>
		public QueryAlertingTimeByAgentAndService( int agentID, int serviceID )
			: base( (int) StatisticsQueryType.AlertingTime ) {
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.AgentID, agentID ) );
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceID, serviceID ) );
		}

		/// <summary>
		/// Unlike the other int-window overloads, this Obsolete attribute has no error flag. On its
		/// own it would give only a warning, but the class-level Obsolete error still applies to
		/// any source reference to the type.
		/// </summary>
		[Obsolete( "This constructor is deprecated. Use 'QueryAlertingTimeByAgentAndService(int agentID, int serviceID, QueryTimeWindow timeWindow)' instead." )]
		public QueryAlertingTimeByAgentAndService( int agentID, int serviceID, int timeWindow )
			: base( (int) StatisticsQueryType.AlertingTime ) {
			// The minute count is wrapped as NMinutes. For example, agentID 2, serviceID 8,
			// timeWindow 10 yield AgentID 2, ServiceID 8, then a 10-minute NMinutes window.
			QueryTimeWindow qtw = new QueryTimeWindow( TimeWindow.NMinutes, timeWindow );
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.AgentID, agentID ) );
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceID, serviceID ) );
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.TimeWindow, qtw ) );
		}

		/// <summary>
		/// The window object is stored as given, as the third criterion.
		/// </summary>
		public QueryAlertingTimeByAgentAndService( int agentID, int serviceID, QueryTimeWindow timeWindow )
			: base( (int) StatisticsQueryType.AlertingTime ) {
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.AgentID, agentID ) );
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceID, serviceID ) );
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.TimeWindow, timeWindow ) );
		}


		/// <summary>
		/// Formula variant: the third criterion is the formula's int value, with no window.
		/// </summary>
		public QueryAlertingTimeByAgentAndService( int agentID, int serviceID, ServiceTimeFormula serviceTimeFormula )
			: base( (int) StatisticsQueryType.AlertingTime ) {
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.AgentID, agentID ) );
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceID, serviceID ) );
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceTimeFormula, (int) serviceTimeFormula ) );
		}

		[Obsolete( "This constructor is deprecated. Use 'QueryAlertingTimeByAgentAndService(int agentID, int serviceID, QueryTimeWindow timeWindow, ServiceTimeFormula serviceTimeFormula)' instead.", true )]
		public QueryAlertingTimeByAgentAndService( int agentID, int serviceID, int timeWindow, ServiceTimeFormula serviceTimeFormula )
			: base( (int) StatisticsQueryType.AlertingTime ) {
			// Four criteria in the order AgentID, ServiceID, TimeWindow, ServiceTimeFormula.
			QueryTimeWindow qtw = new QueryTimeWindow( TimeWindow.NMinutes, timeWindow );
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.AgentID, agentID ) );
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceID, serviceID ) );
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.TimeWindow, qtw ) );
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceTimeFormula, (int) serviceTimeFormula ) );
		}

		/// <summary>
		/// Same four-entry order as the legacy overload, using the caller's window object.
		/// </summary>
		public QueryAlertingTimeByAgentAndService( int agentID, int serviceID, QueryTimeWindow timeWindow, ServiceTimeFormula serviceTimeFormula )
			: base( (int) StatisticsQueryType.AlertingTime ) {
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.AgentID, agentID ) );
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceID, serviceID ) );
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.TimeWindow, timeWindow ) );
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceTimeFormula, (int) serviceTimeFormula ) );
		}
	}

	/// <summary>
	/// Site-scoped AlertingTime. SiteID is always the first criterion, followed by an optional
	/// window, formula, service or agent.
	/// </summary>
	[Serializable]
    [Obsolete( "This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true )]
    public class QuerySiteAlertingTime : StatisticsQuery {
		public QuerySiteAlertingTime( int siteID )
			: base( (int) StatisticsQueryType.AlertingTime ) {
			// Site only: a single SiteID criterion.
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.SiteID, siteID ) );
		}

		/// <summary>
		/// No int-minutes overload exists in this class, so windows must be passed as
		/// QueryTimeWindow objects.
		/// </summary>
		public QuerySiteAlertingTime( int siteID, QueryTimeWindow timeWindow )
			: base( (int) StatisticsQueryType.AlertingTime ) {
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.SiteID, siteID ) );
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.TimeWindow, timeWindow ) );
		}

		public QuerySiteAlertingTime( int siteID, ServiceTimeFormula serviceTimeFormula )
			: base( (int) StatisticsQueryType.AlertingTime ) {
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.SiteID, siteID ) );
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceTimeFormula, (int) serviceTimeFormula ) );
		}

		/// <summary>
		/// SiteID, TimeWindow, ServiceTimeFormula, the same relative order as the service-keyed
		/// AlertingTime builder.
		/// </summary>
		public QuerySiteAlertingTime( int siteID, QueryTimeWindow timeWindow, ServiceTimeFormula serviceTimeFormula )
			: base( (int) StatisticsQueryType.AlertingTime ) {
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.SiteID, siteID ) );
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.TimeWindow, timeWindow ) );
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceTimeFormula, (int) serviceTimeFormula ) );
		}

		/// <summary>
		/// This overload and the next both take two ints and a window; the window's position
		/// decides the meaning. QuerySiteAlertingTime(3, 7, w) filters service 7, while
		/// QuerySiteAlertingTime(3, w, 7) filters agent 7.
		/// </summary>
		public QuerySiteAlertingTime( int siteID, int serviceID, QueryTimeWindow timeWindow )
			: base( (int) StatisticsQueryType.AlertingTime ) {
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.SiteID, siteID ) );
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceID, serviceID ) );
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.TimeWindow, timeWindow ) );
		}

		/// <summary>
		/// Here the trailing int is an agent ID, and AgentID is appended last, after TimeWindow. In
		/// the agent classes AgentID comes first.
		/// </summary>
		public QuerySiteAlertingTime( int siteID, QueryTimeWindow timeWindow, int agentID )
			: base( (int) StatisticsQueryType.AlertingTime ) {
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.SiteID, siteID ) );
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.TimeWindow, timeWindow ) );
			CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.AgentID, agentID ) );
		}
	}

    /// <summary>
    /// No criteria at all: the query carries only the AllAgentsNames kind.
    /// </summary>
    [Serializable]
    [Obsolete( "This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true )]
    public class QueryAllAgentsNames : StatisticsQuery {
        public QueryAllAgentsNames()
            : base( (int) StatisticsQueryType.AllAgentsNames ) {
        }
    }

    /// <summary>
    /// AllAgentsNotReady, either unfiltered or narrowed by one ServiceID.
    /// </summary>
    [Serializable]
    [Obsolete( "This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true )]
    public class QueryAllAgentsNotReady : StatisticsQuery {
        public QueryAllAgentsNotReady()
            : base( (int) StatisticsQueryType.AllAgentsNotReady ) {
        }
        /// <summary>
        /// A single ServiceID criterion. The parameterless overload above adds none.
        /// </summary>
        public QueryAllAgentsNotReady( int serviceID )
            : base( (int) StatisticsQueryType.AllAgentsNotReady ) {
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceID, serviceID ) );
        }
    }

    /// <summary>
    /// Site form of AllAgentsNotReady, with one SiteID criterion.
    /// </summary>
    [Serializable]
    [Obsolete( "This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true )]
    public class QuerySiteAllAgentsNotReady : StatisticsQuery {
        public QuerySiteAllAgentsNotReady( int siteID )
            : base( (int) StatisticsQueryType.AllAgentsNotReady ) {
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.SiteID, siteID ) );
        }
    }

    /// <summary>
    /// AllAgentsNotReadyTime always needs a service, since no parameterless constructor exists.
    /// </summary>
    [Serializable]
    [Obsolete( "This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true )]
    public class QueryAllAgentsNotReadyTime : StatisticsQuery {
        public QueryAllAgentsNotReadyTime( int serviceID )
            : base( (int) StatisticsQueryType.AllAgentsNotReadyTime ) {
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceID, serviceID ) );
        }

        [Obsolete( "This constructor is deprecated. Use 'QueryAllAgentsNotReadyTime(int serviceID, QueryTimeWindow timeWindow)' instead.", true )]
        public QueryAllAgentsNotReadyTime( int serviceID, int timeWindow )
            : base( (int) StatisticsQueryType.AllAgentsNotReadyTime ) {
            // For example, serviceID 5 and timeWindow 60 give ServiceID 5 followed by an NMinutes
            // window of 60.
            QueryTimeWindow qtw = new QueryTimeWindow( TimeWindow.NMinutes, timeWindow );
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceID, serviceID ) );
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.TimeWindow, qtw ) );
        }

        /// <summary>
        /// Two criteria: ServiceID, then the caller's window object.
        /// </summary>
        public QueryAllAgentsNotReadyTime( int serviceID, QueryTimeWindow timeWindow )
            : base( (int) StatisticsQueryType.AllAgentsNotReadyTime ) {
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceID, serviceID ) );
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.TimeWindow, timeWindow ) );
        }
    }

    /// <summary>
    /// Site form of AllAgentsNotReadyTime: SiteID, optionally followed by TimeWindow.
    /// </summary>
    [Serializable]
    [Obsolete( "This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true )]
    public class QuerySiteAllAgentsNotReadyTime : StatisticsQuery {
        public QuerySiteAllAgentsNotReadyTime( int siteID )
            : base( (int) StatisticsQueryType.AllAgentsNotReadyTime ) {
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.SiteID, siteID ) );
        }

        public QuerySiteAllAgentsNotReadyTime( int siteID, QueryTimeWindow timeWindow )
            : base( (int) StatisticsQueryType.AllAgentsNotReadyTime ) {
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.SiteID, siteID ) );
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.TimeWindow, timeWindow ) );
        }
    }

    /// <summary>
    /// AllAgentsState, unfiltered or filtered by one ServiceID; there are no window or formula
    /// overloads.
    /// </summary>
    [Serializable]
    [Obsolete( "This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true )]
    public class QueryAllAgentsState : StatisticsQuery {
        public QueryAllAgentsState()
            : base( (int) StatisticsQueryType.AllAgentsState ) {
        }

        public QueryAllAgentsState( int serviceID )
            : base( (int) StatisticsQueryType.AllAgentsState ) {
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceID, serviceID ) );
        }
    }

    /// <summary>
    /// Site form of AllAgentsState, with a single SiteID criterion.
    /// </summary>
    [Serializable]
    [Obsolete( "This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true )]
    public class QuerySiteAllAgentsState : StatisticsQuery {
        public QuerySiteAllAgentsState( int siteID )
            : base( (int) StatisticsQueryType.AllAgentsState ) {
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.SiteID, siteID ) );
        }
    }

    /// <summary>
    /// AllAgentsTalkTime keyed by service, with an optional window and formula. Every constructor
    /// requires a service ID.
    /// </summary>
    [Serializable]
    [Obsolete( "This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true )]
    public class QueryAllAgentsTalkTime : StatisticsQuery {
        public QueryAllAgentsTalkTime( int serviceID )
            : base( (int) StatisticsQueryType.AllAgentsTalkTime ) {
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceID, serviceID ) );
        }

        [Obsolete( "This constructor is deprecated. Use 'QueryAllAgentsTalkTime(int serviceID, QueryTimeWindow timeWindow)' instead.", true )]
        public QueryAllAgentsTalkTime( int serviceID, int timeWindow )
            : base( (int) StatisticsQueryType.AllAgentsTalkTime ) {
            // The int is converted to an NMinutes window before being stored, as in the other
            // legacy overloads.
            QueryTimeWindow qtw = new QueryTimeWindow( TimeWindow.NMinutes, timeWindow );
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceID, serviceID ) );
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.TimeWindow, qtw ) );
        }

        public QueryAllAgentsTalkTime( int serviceID, QueryTimeWindow timeWindow )
            : base( (int) StatisticsQueryType.AllAgentsTalkTime ) {
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceID, serviceID ) );
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.TimeWindow, timeWindow ) );
        }

        /// <summary>
        /// Formula only: ServiceID then the formula's int value.
        /// </summary>
        public QueryAllAgentsTalkTime( int serviceID, ServiceTimeFormula serviceTimeFormula )
            : base( (int) StatisticsQueryType.AllAgentsTalkTime ) {
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceID, serviceID ) );
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceTimeFormula, (int) serviceTimeFormula ) );
        }

        [Obsolete( "This constructor is deprecated. Use 'QueryAllAgentsTalkTime(int serviceID, QueryTimeWindow timeWindow, ServiceTimeFormula serviceTimeFormula)' instead.", true )]
        public QueryAllAgentsTalkTime( int serviceID, int timeWindow, ServiceTimeFormula serviceTimeFormula )
            : base( (int) StatisticsQueryType.AllAgentsTalkTime ) {
            // Order is ServiceID, TimeWindow, ServiceTimeFormula.
            QueryTimeWindow qtw = new QueryTimeWindow( TimeWindow.NMinutes, timeWindow );
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceID, serviceID ) );
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.TimeWindow, qtw ) );
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceTimeFormula, (int) serviceTimeFormula ) );
        }

        /// <summary>
        /// Window before formula, matching the legacy overload and the AlertingTime builders.
        /// </summary>
        public QueryAllAgentsTalkTime( int serviceID, QueryTimeWindow timeWindow, ServiceTimeFormula serviceTimeFormula )
            : base( (int) StatisticsQueryType.AllAgentsTalkTime ) {
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceID, serviceID ) );
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.TimeWindow, timeWindow ) );
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceTimeFormula, (int) serviceTimeFormula ) );
        }
    }

    /// <summary>
    /// Site form of AllAgentsTalkTime: SiteID, optionally followed by TimeWindow.
    /// </summary>
    [Serializable]
    [Obsolete( "This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true )]
    public class QuerySiteAllAgentsTalkTime : StatisticsQuery {
        public QuerySiteAllAgentsTalkTime( int siteID )
            : base( (int) StatisticsQueryType.AllAgentsTalkTime ) {
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.SiteID, siteID ) );
        }

        public QuerySiteAllAgentsTalkTime( int siteID, QueryTimeWindow timeWindow )
            : base( (int) StatisticsQueryType.AllAgentsTalkTime ) {
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.SiteID, siteID ) );
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.TimeWindow, timeWindow ) );
        }
    }

    /// <summary>
    /// AllAgentsAvailableTime has a parameterless form and no int-minutes overloads, so windows are
    /// passed only as QueryTimeWindow.
    /// </summary>
    [Serializable]
    [Obsolete( "This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true )]
    public class QueryAllAgentsAvailableTime : StatisticsQuery {
        /// <summary>
        /// Adds no criteria, so the query is unfiltered apart from anything the base sets.
        /// </summary>
        public QueryAllAgentsAvailableTime()
            : base( (int) StatisticsQueryType.AllAgentsAvailableTime ) {
        }

        public QueryAllAgentsAvailableTime( int serviceID )
            : base( (int) StatisticsQueryType.AllAgentsAvailableTime ) {
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceID, serviceID ) );
        }

        public QueryAllAgentsAvailableTime( int serviceID, QueryTimeWindow timeWindow )
            : base( (int) StatisticsQueryType.AllAgentsAvailableTime ) {
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceID, serviceID ) );
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.TimeWindow, timeWindow ) );
        }

        public QueryAllAgentsAvailableTime( int serviceID, ServiceTimeFormula serviceTimeFormula )
            : base( (int) StatisticsQueryType.AllAgentsAvailableTime ) {
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceID, serviceID ) );
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceTimeFormula, (int) serviceTimeFormula ) );
        }

        /// <summary>
        /// In this overload ServiceTimeFormula is appended before TimeWindow, the reverse of the
        /// talk-time and alerting-time builders. Code that reads CriteriaList by position rather
        /// than by criterion type gets a different layout from this class.
        /// </summary>
        public QueryAllAgentsAvailableTime( int serviceID, QueryTimeWindow timeWindow, ServiceTimeFormula serviceTimeFormula )
            : base( (int) StatisticsQueryType.AllAgentsAvailableTime ) {
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceID, serviceID ) );
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceTimeFormula, (int) serviceTimeFormula ) );
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.TimeWindow, timeWindow ) );
        }
    }

    /// <summary>
    /// AllAgentsWaitingTime, unfiltered or keyed by service, with an optional window and formula.
    /// </summary>
    [Serializable]
    [Obsolete( "This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true )]
    public class QueryAllAgentsWaitingTime : StatisticsQuery {
        public QueryAllAgentsWaitingTime()
            : base( (int) StatisticsQueryType.AllAgentsWaitingTime ) {
        }

        public QueryAllAgentsWaitingTime( int serviceID )
            : base( (int) StatisticsQueryType.AllAgentsWaitingTime ) {
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceID, serviceID ) );
        }

        [Obsolete( "This constructor is deprecated. Use 'QueryAllAgentsWaitingTime(int serviceID, QueryTimeWindow timeWindow)' instead.", true )]
        public QueryAllAgentsWaitingTime( int serviceID, int timeWindow )
            : base( (int) StatisticsQueryType.AllAgentsWaitingTime ) {
            // For example, timeWindow 20 becomes an NMinutes window of 20, stored after ServiceID.
            QueryTimeWindow qtw = new QueryTimeWindow( TimeWindow.NMinutes, timeWindow );
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceID, serviceID ) );
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.TimeWindow, qtw ) );
        }

        public QueryAllAgentsWaitingTime( int serviceID, QueryTimeWindow timeWindow )
            : base( (int) StatisticsQueryType.AllAgentsWaitingTime ) {
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceID, serviceID ) );
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.TimeWindow, timeWindow ) );
        }

        public QueryAllAgentsWaitingTime( int serviceID, ServiceTimeFormula serviceTimeFormula )
            : base( (int) StatisticsQueryType.AllAgentsWaitingTime ) {
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceID, serviceID ) );
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceTimeFormula, (int) serviceTimeFormula ) );
        }

        [Obsolete( "This constructor is deprecated. Use 'QueryAllAgentsWaitingTime(int serviceID, QueryTimeWindow timeWindow, ServiceTimeFormula serviceTimeFormula)' instead.", true )]
        public QueryAllAgentsWaitingTime( int serviceID, int timeWindow, ServiceTimeFormula serviceTimeFormula )
            : base( (int) StatisticsQueryType.AllAgentsWaitingTime ) {
            // This legacy overload also places the formula before the window, matching the
            // QueryTimeWindow overload below.
            QueryTimeWindow qtw = new QueryTimeWindow( TimeWindow.NMinutes, timeWindow );
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceID, serviceID ) );
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceTimeFormula, (int) serviceTimeFormula ) );
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.TimeWindow, qtw ) );
        }

        /// <summary>
        /// Order is ServiceID, ServiceTimeFormula, TimeWindow, the same as in
        /// QueryAllAgentsAvailableTime.
        /// </summary>
        public QueryAllAgentsWaitingTime( int serviceID, QueryTimeWindow timeWindow, ServiceTimeFormula serviceTimeFormula )
            : base( (int) StatisticsQueryType.AllAgentsWaitingTime ) {
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceID, serviceID ) );
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceTimeFormula, (int) serviceTimeFormula ) );
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.TimeWindow, timeWindow ) );
        }
    }

    /// <summary>
    /// AllAgentsWrapUpTime keyed by service, with no parameterless form, and windows placed before
    /// formulas.
    /// </summary>
    [Serializable]
    [Obsolete( "This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true )]
    public class QueryAllAgentsWrapUpTime : StatisticsQuery {
        public QueryAllAgentsWrapUpTime( int serviceID )
            : base( (int) StatisticsQueryType.AllAgentsWrapUpTime ) {
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceID, serviceID ) );
        }

        [Obsolete( "This constructor is deprecated. Use 'QueryAllAgentsWrapUpTime(int serviceID, QueryTimeWindow timeWindow)' instead.", true )]
        public QueryAllAgentsWrapUpTime( int serviceID, int timeWindow )
            : base( (int) StatisticsQueryType.AllAgentsWrapUpTime ) {
            // The minute count is wrapped as NMinutes; for example, 45 becomes an NMinutes window
            // of 45.
            QueryTimeWindow qtw = new QueryTimeWindow( TimeWindow.NMinutes, timeWindow );
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceID, serviceID ) );
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.TimeWindow, qtw ) );
        }

        public QueryAllAgentsWrapUpTime( int serviceID, QueryTimeWindow timeWindow )
            : base( (int) StatisticsQueryType.AllAgentsWrapUpTime ) {
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceID, serviceID ) );
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.TimeWindow, timeWindow ) );
        }

        public QueryAllAgentsWrapUpTime( int serviceID, ServiceTimeFormula serviceTimeFormula )
            : base( (int) StatisticsQueryType.AllAgentsWrapUpTime ) {
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceID, serviceID ) );
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceTimeFormula, (int) serviceTimeFormula ) );
        }

        [Obsolete( "This constructor is deprecated. Use 'QueryAllAgentsWrapUpTime(int serviceID, QueryTimeWindow timeWindow, ServiceTimeFormula serviceTimeFormula)' instead.", true )]
        public QueryAllAgentsWrapUpTime( int serviceID, int timeWindow, ServiceTimeFormula serviceTimeFormula )
            : base( (int) StatisticsQueryType.AllAgentsWrapUpTime ) {
            // Order is ServiceID, TimeWindow, ServiceTimeFormula, matching the QueryTimeWindow
            // overload below.
            QueryTimeWindow qtw = new QueryTimeWindow( TimeWindow.NMinutes, timeWindow );
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceID, serviceID ) );
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.TimeWindow, qtw ) );
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceTimeFormula, (int) serviceTimeFormula ) );
        }

        public QueryAllAgentsWrapUpTime( int serviceID, QueryTimeWindow timeWindow, ServiceTimeFormula serviceTimeFormula )
            : base( (int) StatisticsQueryType.AllAgentsWrapUpTime ) {
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceID, serviceID ) );
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.TimeWindow, timeWindow ) );
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceTimeFormula, (int) serviceTimeFormula ) );
        }
    }

    /// <summary>
    /// Site form of AllAgentsWrapUpTime: SiteID, optionally followed by TimeWindow.
    /// </summary>
    [Serializable]
    [Obsolete( "This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true )]
    public class QuerySiteAllAgentsWrapUpTime : StatisticsQuery {
        public QuerySiteAllAgentsWrapUpTime( int siteID )
            : base( (int) StatisticsQueryType.AllAgentsWrapUpTime ) {
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.SiteID, siteID ) );
        }

        public QuerySiteAllAgentsWrapUpTime( int siteID, QueryTimeWindow timeWindow )
            : base( (int) StatisticsQueryType.AllAgentsWrapUpTime ) {
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.SiteID, siteID ) );
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.TimeWindow, timeWindow ) );
        }
    }

    /// <summary>
    /// No criteria: the query carries only the AllServicesNames kind.
    /// </summary>
    [Serializable]
    [Obsolete( "This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true )]
    public class QueryAllServicesNames : StatisticsQuery {
        public QueryAllServicesNames()
            : base( (int) StatisticsQueryType.AllServicesNames ) {
        }
    }

    /// <summary>
    /// AnswerDelayTime, unfiltered or keyed by service, with an optional window and formula. It
    /// follows the same overload pattern as QueryAlertingTime.
    /// </summary>
    [Serializable]
    [Obsolete( "This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true )]
    public class QueryAnswerDelayTime : StatisticsQuery {
        public QueryAnswerDelayTime()
            : base( (int) StatisticsQueryType.AnswerDelayTime ) {
        }

        public QueryAnswerDelayTime( int serviceID )
            : base( (int) StatisticsQueryType.AnswerDelayTime ) {
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceID, serviceID ) );
        }

        [Obsolete( "This constructor is deprecated. Use 'QueryAnswerDelayTime(int serviceID, QueryTimeWindow timeWindow)' instead.", true )]
        public QueryAnswerDelayTime( int serviceID, int timeWindow )
            : base( (int) StatisticsQueryType.AnswerDelayTime ) {
            // For example, serviceID 3 and timeWindow 15 give ServiceID 3 followed by an NMinutes
            // window of 15.
            QueryTimeWindow qtw = new QueryTimeWindow( TimeWindow.NMinutes, timeWindow );
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceID, serviceID ) );
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.TimeWindow, qtw ) );
        }

        public QueryAnswerDelayTime( int serviceID, QueryTimeWindow timeWindow )
            : base( (int) StatisticsQueryType.AnswerDelayTime ) {
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceID, serviceID ) );
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.TimeWindow, timeWindow ) );
        }

        /// <summary>
        /// Formula without a window: ServiceID then the formula's int value.
        /// </summary>
        public QueryAnswerDelayTime( int serviceID, ServiceTimeFormula serviceTimeFormula )
            : base( (int) StatisticsQueryType.AnswerDelayTime ) {
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceID, serviceID ) );
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceTimeFormula, (int) serviceTimeFormula ) );
        }

        [Obsolete( "This constructor is deprecated. Use 'QueryAnswerDelayTime(int serviceID, QueryTimeWindow timeWindow, ServiceTimeFormula serviceTimeFormula)' instead.", true )]
        public QueryAnswerDelayTime( int serviceID, int timeWindow, ServiceTimeFormula serviceTimeFormula )
            : base( (int) StatisticsQueryType.AnswerDelayTime ) {
            // Legacy three-criterion form, ordered ServiceID, TimeWindow, ServiceTimeFormula.
            QueryTimeWindow qtw = new QueryTimeWindow( TimeWindow.NMinutes, timeWindow );
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceID, serviceID ) );
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.TimeWindow, qtw ) );
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceTimeFormula, (int) serviceTimeFormula ) );
        }

        /// <summary>
        /// Same order as the legacy overload, using the caller's window object with no null check.
        /// </summary>
        public QueryAnswerDelayTime( int serviceID, QueryTimeWindow timeWindow, ServiceTimeFormula serviceTimeFormula )
            : base( (int) StatisticsQueryType.AnswerDelayTime ) {
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceID, serviceID ) );
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.TimeWindow, timeWindow ) );
            CriteriaList.Add( new StatisticsQueryCriteria( (int) StatisticsQueryCriteriaType.ServiceTimeFormula, (int) serviceTimeFormula ) );
        }
    }
}
