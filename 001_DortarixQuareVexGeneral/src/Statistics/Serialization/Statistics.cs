/*
 * Builds fixed-shape statistics query objects. Each class passes one StatisticsQueries kind to its
 * base constructor, and each constructor then appends StatisticsQueryCriteria entries to the
 * inherited CriteriaList, one per argument, each tagged with a QueryCriteriaType. The classes
 * differ in the query kind they request and in whether the leading criterion is a Service, Site or
 * Agent ID. Integer time windows are wrapped in a QueryTimeWindow built with TimeWindow.NMinutes,
 * and enum arguments are stored as their integer values. Every class carries Obsolete with the
 * error flag set to true, so any reference to these types in compiled code is a build error.
 */
namespace Dortarix.QuareVex.General.Statistics.Serialization
{
    using System;
    using Subsystem;

    /// <summary>
    /// Requests the MediaOutcome statistic for one service, optionally narrowed by a time window;
    /// each constructor adds the Service criterion first.
    /// </summary>
    [Serializable, Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
    public class QueryMediaOutcome : StatisticsQuery
    {
        /// <summary>
        /// Adds only the Service criterion, so no TimeWindow entry is present and the query carries
        /// no window restriction of its own.
        /// </summary>
        public QueryMediaOutcome( int serviceID ) : base( StatisticsQueries.MediaOutcome )
        {
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Service, serviceID ) );

        }

        /// <summary>
        /// Deprecated constructor.
        /// </summary>
        [Obsolete("This constructor is deprecated. Use 'QueryMediaOutcome(int serviceID, QueryTimeWindow timeWindow)' instead.", true)]
        public QueryMediaOutcome(int serviceID, int timeWindow) : base( StatisticsQueries.MediaOutcome )
        {
            // The raw integer is wrapped before it is stored, so the list holds a QueryTimeWindow
            // exactly as the preferred overload does. For example, arguments (4, 15) yield a
            // Service entry for 4, then a TimeWindow entry holding a QueryTimeWindow built from
            // (NMinutes, 15).
            QueryTimeWindow qtw = new QueryTimeWindow( TimeWindow.NMinutes, timeWindow );
            
            // Service goes in before TimeWindow, which is the same order the QueryTimeWindow
            // overload below uses.
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Service, serviceID ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.TimeWindow, qtw ) );
        }
                
        /// <summary>
        /// The caller's QueryTimeWindow is stored as given. It is not checked for null here, so a
        /// null window becomes a TimeWindow criterion with a null value.
        /// </summary>
        public QueryMediaOutcome( int serviceID, QueryTimeWindow timeWindow ) : base( StatisticsQueries.MediaOutcome )
        {
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Service, serviceID ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.TimeWindow, timeWindow ) );
        }

    }

    /// <summary>
    /// Requests the NotReadyTime statistic keyed by service ID, with optional time window and
    /// ServiceTimeFormula criteria appended in that order.
    /// </summary>
    [Serializable, Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
    public class QueryNotReadyTime : StatisticsQuery
    {
        /// <summary>
        /// Adds no criteria at all, so the query holds only its NotReadyTime kind and whatever the
        /// base constructor sets up.
        /// </summary>
        public QueryNotReadyTime() : base( StatisticsQueries.NotReadyTime )
        {

        }

        /// <summary>
        /// A single Service criterion, with no window and no formula.
        /// </summary>
        public QueryNotReadyTime( int serviceID ) : base( StatisticsQueries.NotReadyTime )
        {
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Service, serviceID ) );
        }

        /// <summary>
        /// Deprecated constructor.
        /// </summary>
        [Obsolete("This constructor is deprecated. Use 'QueryNotReadyTime(int serviceID, QueryTimeWindow timeWindow)' instead.", true)]
        public QueryNotReadyTime(int serviceID, int timeWindow) : base( StatisticsQueries.NotReadyTime )
        {
            // In this class a second int argument means a time window. Compare
            // QuerySiteNotReadyTime, where (int, int) means site and agent.
            QueryTimeWindow qtw = new QueryTimeWindow( TimeWindow.NMinutes, timeWindow );

            // The order here is Service then TimeWindow, the same as the preferred overload, so
            // both produce identical lists for equal inputs.
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Service, serviceID ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.TimeWindow, qtw ) );
        }
                
        public QueryNotReadyTime( int serviceID, QueryTimeWindow timeWindow ) : base( StatisticsQueries.NotReadyTime )
        {
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Service, serviceID ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.TimeWindow, timeWindow ) );
        }

        /// <summary>
        /// The enum is cast to int, so the criterion stores the formula's underlying numeric value
        /// rather than the enum itself.
        /// </summary>
        public QueryNotReadyTime(int serviceID, ServiceTimeFormula serviceTimeFormula) : base( StatisticsQueries.NotReadyTime )
        {
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Service,serviceID ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.ServiceTimeFormula, (int)serviceTimeFormula ) );
        }
        
        /// <summary>
        /// Deprecated constructor.
        /// </summary>
        [Obsolete("This constructor is deprecated. Use 'QueryNotReadyTime(int serviceID, QueryTimeWindow timeWindow, ServiceTimeFormula serviceTimeFormula)' instead.", true)]
        public QueryNotReadyTime(int serviceID, int timeWindow, ServiceTimeFormula serviceTimeFormula) : base( StatisticsQueries.NotReadyTime )
        {
            // The deprecated three-argument form wraps the integer window in the same way as the
            // two-argument form, then appends the formula after it.
            QueryTimeWindow qtw = new QueryTimeWindow( TimeWindow.NMinutes, timeWindow );

            // The list ends up in the order Service, TimeWindow, ServiceTimeFormula, matching the
            // overload that takes a QueryTimeWindow.
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Service, serviceID ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.TimeWindow, qtw ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.ServiceTimeFormula, (int)serviceTimeFormula ) );
        }
                
        /// <summary>
        /// The full form yields three entries in the order Service, TimeWindow, ServiceTimeFormula,
        /// the last as an int.
        /// </summary>
        public QueryNotReadyTime( int serviceID, QueryTimeWindow timeWindow, ServiceTimeFormula serviceTimeFormula ) : base( StatisticsQueries.NotReadyTime )
        {
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Service, serviceID ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.TimeWindow, timeWindow ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.ServiceTimeFormula, (int)serviceTimeFormula ) );
        }
    }

    /// <summary>
    /// Requests the same NotReadyTime kind as QueryNotReadyTime, but the leading criterion is Site
    /// rather than Service, and an Agent criterion can be added. There are no integer-window
    /// overloads here.
    /// </summary>
    [Serializable, Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
    public class QuerySiteNotReadyTime : StatisticsQuery
    {
        /// <summary>
        /// Adds a single Site criterion, leaving out time window, formula and agent.
        /// </summary>
        public QuerySiteNotReadyTime(int siteID) : base( StatisticsQueries.NotReadyTime )
        {
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Site,siteID ) );
        }
                
        /// <summary>
        /// Appends Site, then the TimeWindow given as a QueryTimeWindow.
        /// </summary>
        public QuerySiteNotReadyTime( int siteID, QueryTimeWindow timeWindow ) : base( StatisticsQueries.NotReadyTime )
        {
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Site, siteID ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.TimeWindow, timeWindow ) );
        }

        /// <summary>
        /// Appends Site, then the formula cast to its integer value.
        /// </summary>
        public QuerySiteNotReadyTime(int siteID, ServiceTimeFormula serviceTimeFormula) : base( StatisticsQueries.NotReadyTime )
        {
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Site, siteID ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.ServiceTimeFormula, (int)serviceTimeFormula ) );
        }
                
        /// <summary>
        /// Appends three entries in the order Site, TimeWindow, ServiceTimeFormula.
        /// </summary>
        public QuerySiteNotReadyTime(int siteID, QueryTimeWindow timeWindow, ServiceTimeFormula serviceTimeFormula) : base( StatisticsQueries.NotReadyTime )
        {
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Site, siteID ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.TimeWindow, timeWindow ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.ServiceTimeFormula, (int)serviceTimeFormula ) );
        }        

        /// <summary>
        /// Because there is no integer-window overload in this class, a second int binds here and
        /// is stored as an Agent criterion. For example, (3, 9) gives Site 3 and Agent 9, not a
        /// nine-unit window.
        /// </summary>
        public QuerySiteNotReadyTime(int siteID, int agentID) : base( StatisticsQueries.NotReadyTime )
        {
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Site, siteID ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Agent, agentID ) );
        }

        /// <summary>
        /// The Agent criterion always comes last, after any window or formula entries, across these
        /// overloads.
        /// </summary>
        public QuerySiteNotReadyTime(int siteID, QueryTimeWindow timeWindow, int agentID) : base( StatisticsQueries.NotReadyTime )
        {
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Site, siteID ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.TimeWindow, timeWindow ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Agent, agentID ) );
        }

        /// <summary>
        /// Appends Site, then the formula as an int, then Agent. There is no TimeWindow entry.
        /// </summary>
        public QuerySiteNotReadyTime(int siteID, ServiceTimeFormula serviceTimeFormula, int agentID) : base( StatisticsQueries.NotReadyTime )
        {
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Site, siteID ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.ServiceTimeFormula, (int)serviceTimeFormula ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Agent, agentID ) );
        }
                
        /// <summary>
        /// The fullest form yields four entries: Site, TimeWindow, ServiceTimeFormula as an int,
        /// and Agent.
        /// </summary>
        public QuerySiteNotReadyTime(int siteID, QueryTimeWindow timeWindow, ServiceTimeFormula serviceTimeFormula, int agentID) : base( StatisticsQueries.NotReadyTime )
        {
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Site, siteID ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.TimeWindow, timeWindow ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.ServiceTimeFormula, (int)serviceTimeFormula ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Agent, agentID ) );
        }        
    }

    /// <summary>
    /// Requests NotReadyTime keyed by agent ID alone, with an optional time window. Unlike the
    /// ready-time agent class, it has no ServiceTimeFormula overloads.
    /// </summary>
    [Serializable, Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
    public class QueryNotReadyTimeByAgent : StatisticsQuery
    {
        /// <summary>
        /// Adds a single Agent criterion and no Service or Site entry.
        /// </summary>
        public QueryNotReadyTimeByAgent(int agentID) : base( StatisticsQueries.NotReadyTime )
        {
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Agent, agentID ) );
        }

        /// <summary>
        /// Deprecated constructor.
        /// </summary>
        [Obsolete("This constructor is deprecated. Use 'QueryNotReadyTimeByAgent(int agentID, QueryTimeWindow timeWindow)' instead.", true)]
        public QueryNotReadyTimeByAgent(int agentID, int timeWindow) : base( StatisticsQueries.NotReadyTime )
        {
            // Wraps the integer in a QueryTimeWindow with NMinutes. For example, (12, 60) stores
            // Agent 12, then a window built from (NMinutes, 60).
            QueryTimeWindow qtw = new QueryTimeWindow( TimeWindow.NMinutes, timeWindow );

            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Agent, agentID ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.TimeWindow, qtw ) );
        }
                
        /// <summary>
        /// Appends Agent, then the supplied QueryTimeWindow unchanged.
        /// </summary>
        public QueryNotReadyTimeByAgent( int agentID, QueryTimeWindow timeWindow ) : base( StatisticsQueries.NotReadyTime )
        {
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Agent, agentID ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.TimeWindow, timeWindow ) );
        }
    }

    /// <summary>
    /// Requests the NuisanceRatio kind for a service. Its non-deprecated constructors build the
    /// same criteria as QueryNuisanceRatio, which lacks the integer-window overload.
    /// </summary>
    [Serializable, Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
    public class NuisanceRatio : StatisticsQuery
    {
        /// <summary>
        /// Adds only the Service criterion.
        /// </summary>
        public NuisanceRatio( int serviceID ) : base( StatisticsQueries.NuisanceRatio )
        {
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Service, serviceID ) );

        }

        /// <summary>
        /// Deprecated constructor.
        /// </summary>
        [Obsolete("This constructor is deprecated. Use 'NuisanceRatio(int serviceID, QueryTimeWindow timeWindow)' instead.", true)]
        public NuisanceRatio(int serviceID, int timeWindow) : base( StatisticsQueries.NuisanceRatio )
        {
            // Wraps the integer window first, then appends Service and TimeWindow in that order.
            QueryTimeWindow qtw = new QueryTimeWindow( TimeWindow.NMinutes, timeWindow );
            
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Service, serviceID ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.TimeWindow, qtw ) );
        }
                
        /// <summary>
        /// Appends Service, then the given QueryTimeWindow, the same result as QueryNuisanceRatio
        /// for equal arguments.
        /// </summary>
        public NuisanceRatio( int serviceID, QueryTimeWindow timeWindow ) : base( StatisticsQueries.NuisanceRatio )
        {
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Service, serviceID ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.TimeWindow, timeWindow ) );
        }

    }

    /// <summary>
    /// Requests the NuisanceRatio kind for a service, taking the window only as a QueryTimeWindow.
    /// </summary>
    [Serializable, Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
    public class QueryNuisanceRatio : StatisticsQuery
    {
        /// <summary>
        /// Adds a single Service criterion.
        /// </summary>
        public QueryNuisanceRatio( int serviceID ) : base( StatisticsQueries.NuisanceRatio )
        {
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Service, serviceID ) );

        }
        
        /// <summary>
        /// Appends Service, then TimeWindow.
        /// </summary>
        public QueryNuisanceRatio( int serviceID, QueryTimeWindow timeWindow ) : base( StatisticsQueries.NuisanceRatio )
        {
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Service, serviceID ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.TimeWindow, timeWindow ) );
        }

    }

    /// <summary>
    /// Requests OutboundCallsPredictive for one service. It offers no window or formula variants,
    /// so the list always holds exactly one Service entry after construction.
    /// </summary>
    [Serializable, Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
    public class QueryOutboundCallsPredictive : StatisticsQuery
    {
        /// <summary>
        /// Adds the Service criterion only.
        /// </summary>
        public QueryOutboundCallsPredictive( int serviceID ) : base( StatisticsQueries.OutboundCallsPredictive )
        {
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Service, serviceID ) );
        }        
    }


    /// <summary>
    /// Requests OutboundCallsPower for one service. It has the same single-criterion shape as the
    /// other outbound queries.
    /// </summary>
    [Serializable, Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
    public class QueryOutboundCallsPower : StatisticsQuery
    {
        /// <summary>
        /// Adds the Service criterion only.
        /// </summary>
        public QueryOutboundCallsPower( int serviceID ) : base( StatisticsQueries.OutboundCallsPower )
        {
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Service, serviceID ) );
        }        
    }

    /// <summary>
    /// Requests OutboundCallsRetention for one service, with a single Service criterion.
    /// </summary>
    [Serializable, Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
    public class QueryOutboundCallsRetention : StatisticsQuery
    {
        /// <summary>
        /// Adds the Service criterion only.
        /// </summary>
        public QueryOutboundCallsRetention( int serviceID ) : base( StatisticsQueries.OutboundCallsRetention )
        {
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Service, serviceID ) );
        }        
    }

    /// <summary>
    /// Requests OutboundCallsRouting for one service, with a single Service criterion.
    /// </summary>
    [Serializable, Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
    public class QueryOutboundCallsRouting : StatisticsQuery
    {
        /// <summary>
        /// Adds the Service criterion only.
        /// </summary>
        public QueryOutboundCallsRouting( int serviceID ) : base( StatisticsQueries.OutboundCallsRouting )
        {
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Service, serviceID ) );
        }        
    }


    /// <summary>
    /// Requests QueueLength, either unrestricted or for one service.
    /// </summary>
    [Serializable, Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
    public class QueryQueueLength : StatisticsQuery
    {
        /// <summary>
        /// Adds no criteria, so only the QueueLength kind is set.
        /// </summary>
        public QueryQueueLength() : base( StatisticsQueries.QueueLength )
        {

        }

        /// <summary>
        /// Narrows the query to one service through a Service criterion.
        /// </summary>
        public QueryQueueLength(int serviceID) : base( StatisticsQueries.QueueLength )
        {
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Service,serviceID ) );

        }
    }

    /// <summary>
    /// Mirrors QueryNotReadyTime with the ReadyTime kind: a Service criterion, then optional
    /// TimeWindow and ServiceTimeFormula entries in that order.
    /// </summary>
    [Serializable, Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
    public class QueryReadyTime : StatisticsQuery
    {
        /// <summary>
        /// Adds no criteria beyond the ReadyTime kind.
        /// </summary>
        public QueryReadyTime() : base(  StatisticsQueries.ReadyTime )
        {

        }

        /// <summary>
        /// Adds a single Service criterion.
        /// </summary>
        public QueryReadyTime(int serviceID) : base( StatisticsQueries.ReadyTime )
        {
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Service,serviceID ) );
        }

        /// <summary>
        /// Deprecated constructor.
        /// </summary>
        [Obsolete("This constructor is deprecated. Use 'QueryReadyTime(int serviceID, QueryTimeWindow timeWindow)' instead.", true)]
        public QueryReadyTime(int serviceID, int timeWindow) : base( StatisticsQueries.ReadyTime )
        {
            // A second int here is a time window. For example, (5, 30) stores Service 5, then a
            // QueryTimeWindow built from (NMinutes, 30).
            QueryTimeWindow qtw = new QueryTimeWindow( TimeWindow.NMinutes, timeWindow );

            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Service, serviceID ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.TimeWindow, qtw ) );
        }
                
        /// <summary>
        /// Appends Service, then the caller's QueryTimeWindow.
        /// </summary>
        public QueryReadyTime( int serviceID, QueryTimeWindow timeWindow ) : base( StatisticsQueries.ReadyTime )
        {
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Service, serviceID ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.TimeWindow, timeWindow ) );
        }

        /// <summary>
        /// Appends Service, then the formula cast to int.
        /// </summary>
        public QueryReadyTime(int serviceID, ServiceTimeFormula serviceTimeFormula) : base( StatisticsQueries.ReadyTime )
        {
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Service,serviceID ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.ServiceTimeFormula, (int)serviceTimeFormula ) );
        }
        
        /// <summary>
        /// Deprecated constructor.
        /// </summary>
        [Obsolete("This constructor is deprecated. Use 'QueryReadyTime(int serviceID, QueryTimeWindow timeWindow, ServiceTimeFormula serviceTimeFormula)' instead.", true)]
        public QueryReadyTime(int serviceID, int timeWindow, ServiceTimeFormula serviceTimeFormula) : base( StatisticsQueries.ReadyTime )
        {
            // Wraps the integer window and then appends it between Service and the formula,
            // keeping the same order as the preferred overload.
            QueryTimeWindow qtw = new QueryTimeWindow( TimeWindow.NMinutes, timeWindow );

            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Service, serviceID ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.TimeWindow, qtw ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.ServiceTimeFormula, (int)serviceTimeFormula ) );
        }
                
        /// <summary>
        /// The full form yields Service, TimeWindow, ServiceTimeFormula. QuerySignInTime puts the
        /// formula before the window instead.
        /// </summary>
        public QueryReadyTime( int serviceID, QueryTimeWindow timeWindow, ServiceTimeFormula serviceTimeFormula ) : base( StatisticsQueries.ReadyTime )
        {
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Service, serviceID ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.TimeWindow, timeWindow ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.ServiceTimeFormula, (int)serviceTimeFormula ) );
        }
    }

    /// <summary>
    /// Mirrors QuerySiteNotReadyTime with the ReadyTime kind. It is keyed by site, with optional
    /// window, formula and trailing agent criteria.
    /// </summary>
    [Serializable, Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
    public class QuerySiteReadyTime : StatisticsQuery
    {
        /// <summary>
        /// Adds a single Site criterion.
        /// </summary>
        public QuerySiteReadyTime(int siteID) : base( StatisticsQueries.ReadyTime )
        {
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Site,siteID ) );
        }
                
        /// <summary>
        /// Appends Site, then TimeWindow.
        /// </summary>
        public QuerySiteReadyTime( int siteID, QueryTimeWindow timeWindow ) : base( StatisticsQueries.ReadyTime )
        {
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Site, siteID ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.TimeWindow, timeWindow ) );
        }

        /// <summary>
        /// Appends Site, then the formula as an int.
        /// </summary>
        public QuerySiteReadyTime(int siteID, ServiceTimeFormula serviceTimeFormula) : base( StatisticsQueries.ReadyTime )
        {
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Site, siteID ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.ServiceTimeFormula, (int)serviceTimeFormula ) );
        }
                
        /// <summary>
        /// Appends Site, TimeWindow and ServiceTimeFormula in that order.
        /// </summary>
        public QuerySiteReadyTime(int siteID, QueryTimeWindow timeWindow, ServiceTimeFormula serviceTimeFormula) : base( StatisticsQueries.ReadyTime )
        {
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Site, siteID ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.TimeWindow, timeWindow ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.ServiceTimeFormula, (int)serviceTimeFormula ) );
        }

        /// <summary>
        /// With no integer-window overload in this class, the second int is an agent. (2, 8) stores
        /// Site 2 and Agent 8.
        /// </summary>
        public QuerySiteReadyTime(int siteID, int agentID) : base( StatisticsQueries.ReadyTime )
        {
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Site, siteID ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Agent, agentID ) );
        }

        /// <summary>
        /// Appends Site, TimeWindow and then Agent, so Agent stays last.
        /// </summary>
        public QuerySiteReadyTime(int siteID, QueryTimeWindow timeWindow, int agentID) : base( StatisticsQueries.ReadyTime )
        {
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Site, siteID ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.TimeWindow, timeWindow ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Agent, agentID ) );
        }

        /// <summary>
        /// Appends Site, the formula as an int, and then Agent.
        /// </summary>
        public QuerySiteReadyTime(int siteID, ServiceTimeFormula serviceTimeFormula, int agentID) : base( StatisticsQueries.ReadyTime )
        {
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Site, siteID ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.ServiceTimeFormula, (int)serviceTimeFormula ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Agent, agentID ) );
        }
                
        /// <summary>
        /// Yields four entries: Site, TimeWindow, ServiceTimeFormula and Agent.
        /// </summary>
        public QuerySiteReadyTime(int siteID, QueryTimeWindow timeWindow, ServiceTimeFormula serviceTimeFormula, int agentID) : base( StatisticsQueries.ReadyTime )
        {
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Site, siteID ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.TimeWindow, timeWindow ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.ServiceTimeFormula, (int)serviceTimeFormula ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Agent, agentID ) );
        }
    }

    /// <summary>
    /// Requests ReadyTime keyed by agent. Unlike QueryNotReadyTimeByAgent, it also accepts a
    /// ServiceTimeFormula, which is appended after any window.
    /// </summary>
    [Serializable, Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
    public class QueryReadyTimeByAgent : StatisticsQuery
    {
        /// <summary>
        /// Adds a single Agent criterion.
        /// </summary>
        public QueryReadyTimeByAgent(int agentID) : base( StatisticsQueries.ReadyTime )
        {
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Agent, agentID ) );
        }

        /// <summary>
        /// Deprecated constructor.
        /// </summary>
        [Obsolete("This constructor is deprecated. Use 'QueryReadyTimeByAgent(int agentID, QueryTimeWindow timeWindow)' instead.", true)]
        public QueryReadyTimeByAgent(int agentID, int timeWindow) : base( StatisticsQueries.ReadyTime )
        {
            // Wraps the integer window. (12, 45) yields Agent 12, then a window built from
            // (NMinutes, 45).
            QueryTimeWindow qtw = new QueryTimeWindow( TimeWindow.NMinutes, timeWindow );

            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Agent, agentID ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.TimeWindow, qtw ) );
        }
                
        /// <summary>
        /// Appends Agent, then the given QueryTimeWindow.
        /// </summary>
        public QueryReadyTimeByAgent( int agentID, QueryTimeWindow timeWindow ) : base( StatisticsQueries.ReadyTime )
        {
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Agent, agentID ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.TimeWindow, timeWindow ) );
        }

        /// <summary>
        /// Appends Agent, then the formula as its integer value.
        /// </summary>
        public QueryReadyTimeByAgent(int agentID, ServiceTimeFormula serviceTimeFormula) : base( StatisticsQueries.ReadyTime )
        {
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Agent, agentID ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.ServiceTimeFormula, (int)serviceTimeFormula ) );
        }
        
        /// <summary>
        /// Deprecated constructor.
        /// </summary>
        [Obsolete("This constructor is deprecated. Use 'QueryReadyTimeByAgent(int agentID, QueryTimeWindow timeWindow, ServiceTimeFormula serviceTimeFormula)' instead.", true)]
        public QueryReadyTimeByAgent(int agentID, int timeWindow, ServiceTimeFormula serviceTimeFormula) : base( StatisticsQueries.ReadyTime )
        {
            // Wraps the window and appends entries in the order Agent, TimeWindow,
            // ServiceTimeFormula, matching the preferred overload.
            QueryTimeWindow qtw = new QueryTimeWindow( TimeWindow.NMinutes, timeWindow );

            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Agent, agentID ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.TimeWindow, qtw ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.ServiceTimeFormula, (int)serviceTimeFormula ) );
        }

                
        /// <summary>
        /// Yields Agent, TimeWindow and ServiceTimeFormula, the formula stored as an int.
        /// </summary>
        public QueryReadyTimeByAgent( int agentID, QueryTimeWindow timeWindow, ServiceTimeFormula serviceTimeFormula ) : base( StatisticsQueries.ReadyTime )
        {
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Agent, agentID ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.TimeWindow, timeWindow ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.ServiceTimeFormula, (int)serviceTimeFormula ) );
        }
    }

    /// <summary>
    /// Requests ServiceLevel for a service. Optional criteria are a time window, a ServiceLevelType
    /// and a ServiceLevelFormula, always appended in that order after Service. Both enums are
    /// stored as ints.
    /// </summary>
    [Serializable, Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
    public class QueryServiceLevel : StatisticsQuery
    {
        /// <summary>
        /// Adds a single Service criterion.
        /// </summary>
        public QueryServiceLevel( int serviceID ) : base( StatisticsQueries.ServiceLevel )
        {
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Service, serviceID ) );

        }

        /// <summary>
        /// Deprecated constructor.
        /// </summary>
        [Obsolete("This constructor is deprecated. Use 'QueryServiceLevel(int serviceID, QueryTimeWindow timeWindow)' instead.", true)]
        public QueryServiceLevel(int serviceID, int timeWindow) : base( StatisticsQueries.ServiceLevel )
        {
            // Wraps the integer window before appending Service and TimeWindow.
            QueryTimeWindow qtw = new QueryTimeWindow( TimeWindow.NMinutes, timeWindow );
            
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Service, serviceID ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.TimeWindow, qtw ) );
        }
                
        /// <summary>
        /// Appends Service, then the caller's QueryTimeWindow.
        /// </summary>
        public QueryServiceLevel( int serviceID, QueryTimeWindow timeWindow ) : base( StatisticsQueries.ServiceLevel )
        {
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Service, serviceID ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.TimeWindow, timeWindow ) );
        }


        /// <summary>
        /// Because ServiceLevelType and ServiceLevelFormula are distinct parameter types, the
        /// argument's enum type chooses between this overload and the next. This one stores a
        /// ServiceLevelType entry.
        /// </summary>
        public QueryServiceLevel(int serviceID, ServiceLevelType servLevelType) : base( StatisticsQueries.ServiceLevel )
        {
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Service, serviceID ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.ServiceLevelType, (int)servLevelType ) );
        }

        /// <summary>
        /// Stores a ServiceLevelFormula entry as its integer value, with no type entry.
        /// </summary>
        public QueryServiceLevel(int serviceID, ServiceLevelFormula servLevelFormula) : base( StatisticsQueries.ServiceLevel )
        {
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Service, serviceID ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.ServiceLevelFormula, (int)servLevelFormula ) );
        }

        /// <summary>
        /// Appends Service, then the type, then the formula, both as ints.
        /// </summary>
        public QueryServiceLevel(int serviceID, ServiceLevelType servLevelType, ServiceLevelFormula servLevelFormula) : base( StatisticsQueries.ServiceLevel )
        {
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Service, serviceID ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.ServiceLevelType, (int)servLevelType ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.ServiceLevelFormula, (int)servLevelFormula ) );
        }

        /// <summary>
        /// Deprecated constructor.
        /// </summary>
        [Obsolete("This constructor is deprecated. Use 'QueryServiceLevel(int serviceID, int timeWindow, ServiceLevelType servLevelType)' instead.", true)]
        public QueryServiceLevel(int serviceID, int timeWindow, ServiceLevelType servLevelType) : base( StatisticsQueries.ServiceLevel )
        {
            // Wraps the integer window, then appends Service, TimeWindow and ServiceLevelType.
            QueryTimeWindow qtw = new QueryTimeWindow( TimeWindow.NMinutes, timeWindow );

            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Service, serviceID ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.TimeWindow, qtw ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.ServiceLevelType, (int)servLevelType ) );
        }

        /// <summary>
        /// Appends Service, TimeWindow and ServiceLevelType, in the same order as the deprecated
        /// form above.
        /// </summary>
        public QueryServiceLevel( int serviceID, QueryTimeWindow timeWindow, ServiceLevelType servLevelType ) : base( StatisticsQueries.ServiceLevel )
        {
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Service, serviceID ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.TimeWindow, timeWindow ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.ServiceLevelType, (int)servLevelType ) );
        }

        /// <summary>
        /// Deprecated constructor.
        /// </summary>
        [Obsolete("This constructor is deprecated. Use 'QueryServiceLevel(int serviceID, QueryTimeWindow timeWindow, ServiceLevelFormula servLevelFormula)' instead.", true)]
        public QueryServiceLevel(int serviceID, int timeWindow, ServiceLevelFormula servLevelFormula) : base( StatisticsQueries.ServiceLevel )
        {
            // Wraps the window, then appends Service, TimeWindow and ServiceLevelFormula.
            QueryTimeWindow qtw = new QueryTimeWindow( TimeWindow.NMinutes, timeWindow );

            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Service, serviceID ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.TimeWindow, qtw ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.ServiceLevelFormula, (int)servLevelFormula ) );
        }

        /// <summary>
        /// Appends Service, TimeWindow and ServiceLevelFormula.
        /// </summary>
        public QueryServiceLevel( int serviceID, QueryTimeWindow timeWindow, ServiceLevelFormula servLevelFormula ) : base( StatisticsQueries.ServiceLevel )
        {
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Service, serviceID ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.TimeWindow, timeWindow ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.ServiceLevelFormula, (int)servLevelFormula ) );
        }


        /// <summary>
        /// Deprecated constructor.
        /// </summary>
        [Obsolete("This constructor is deprecated. Use 'QueryServiceLevel(int serviceID, QueryTimeWindow timeWindow, ServiceLevelType servLevelType, ServiceLevelFormula servLevelFormula)' instead.", true)]
        public QueryServiceLevel(int serviceID, int timeWindow, ServiceLevelType servLevelType, ServiceLevelFormula servLevelFormula) : base( StatisticsQueries.ServiceLevel )
        {
            // Wraps the integer window. The result has four entries: Service, TimeWindow,
            // ServiceLevelType, ServiceLevelFormula.
            QueryTimeWindow qtw = new QueryTimeWindow( TimeWindow.NMinutes, timeWindow );

            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Service, serviceID ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.TimeWindow, qtw ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.ServiceLevelType, (int)servLevelType ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.ServiceLevelFormula, (int)servLevelFormula ) );
        }

        /// <summary>
        /// The fullest form gives the same four-entry order, taking a ready-made QueryTimeWindow.
        /// </summary>
        public QueryServiceLevel(int serviceID, QueryTimeWindow timeWindow, ServiceLevelType servLevelType, ServiceLevelFormula servLevelFormula) : base( StatisticsQueries.ServiceLevel )
        {
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Service, serviceID ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.TimeWindow, timeWindow ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.ServiceLevelType, (int)servLevelType ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.ServiceLevelFormula, (int)servLevelFormula ) );
        }

    }

    /// <summary>
    /// Requests SessionOutcome for a service, optionally narrowed by a time window.
    /// </summary>
    [Serializable, Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
    public class QuerySessionOutcome : StatisticsQuery
    {
        /// <summary>
        /// Adds a single Service criterion.
        /// </summary>
        public QuerySessionOutcome( int serviceID ) : base( StatisticsQueries.SessionOutcome )
        {
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Service, serviceID ) );

        }

        /// <summary>
        /// Deprecated constructor.
        /// </summary>
        [Obsolete("This constructor is deprecated. Use 'QuerySessionOutcome(int serviceID, QueryTimeWindow timeWindow)' instead.", true)]
        public QuerySessionOutcome(int serviceID, int timeWindow) : base( StatisticsQueries.SessionOutcome )
        {
            // Wraps the integer window. (6, 10) yields Service 6, then a window built from
            // (NMinutes, 10).
            QueryTimeWindow qtw = new QueryTimeWindow( TimeWindow.NMinutes, timeWindow );
            
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Service, serviceID ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.TimeWindow, qtw ) );
        }
                
        /// <summary>
        /// Appends Service, then TimeWindow.
        /// </summary>
        public QuerySessionOutcome( int serviceID, QueryTimeWindow timeWindow ) : base( StatisticsQueries.SessionOutcome )
        {
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Service, serviceID ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.TimeWindow, timeWindow ) );
        }

    }


    /// <summary>
    /// Passes StatisticsQueries.SiteSignInTime for every overload, including the service-keyed
    /// ones. When a ServiceTimeFormula and a window are both given, the formula is appended before
    /// the window.
    /// </summary>
    [Serializable, Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
    public class QuerySignInTime : StatisticsQuery
    {
        /// <summary>
        /// Adds only a formula criterion as an int, with no Service, Site or Agent entry.
        /// </summary>
        public QuerySignInTime(ServiceTimeFormula serviceTimeFormula) : base( StatisticsQueries.SiteSignInTime )
        {
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.ServiceTimeFormula,(int)serviceTimeFormula ) );

        }

        /// <summary>
        /// Deprecated constructor.
        /// </summary>
        [Obsolete("This constructor is deprecated. Use 'QuerySignInTime(ServiceTimeFormula serviceTimeFormula, QueryTimeWindow timeWindow)' instead.", true)]
        public QuerySignInTime(ServiceTimeFormula serviceTimeFormula, int timeWindow) : base( StatisticsQueries.SiteSignInTime )
        {
            // Wraps the integer window and appends it after the formula, so the order is
            // ServiceTimeFormula, TimeWindow.
            QueryTimeWindow qtw = new QueryTimeWindow( TimeWindow.NMinutes, timeWindow );

            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.ServiceTimeFormula, (int)serviceTimeFormula ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.TimeWindow, qtw ) );
        }
                
        /// <summary>
        /// Appends the formula as an int, then the given QueryTimeWindow.
        /// </summary>
        public QuerySignInTime( ServiceTimeFormula serviceTimeFormula, QueryTimeWindow timeWindow ) : base( StatisticsQueries.SiteSignInTime )
        {
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.ServiceTimeFormula, (int)serviceTimeFormula ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.TimeWindow, timeWindow ) );
        }

        /// <summary>
        /// Adds a single Service criterion under the SiteSignInTime kind.
        /// </summary>
        public QuerySignInTime(int serviceID) : base( StatisticsQueries.SiteSignInTime )
        {
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Service,serviceID ) );
        }

        /// <summary>
        /// Deprecated constructor.
        /// </summary>
        [Obsolete("This constructor is deprecated. Use 'QuerySignInTime(int serviceID, QueryTimeWindow timeWindow)' instead.", true)]
        public QuerySignInTime(int serviceID, int timeWindow) : base( StatisticsQueries.SiteSignInTime )
        {
            // Wraps the integer window. (3, 20) yields Service 3, then a window built from
            // (NMinutes, 20).
            QueryTimeWindow qtw = new QueryTimeWindow( TimeWindow.NMinutes, timeWindow );

            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Service, serviceID ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.TimeWindow, qtw ) );
        }
                
        /// <summary>
        /// Appends Service, then TimeWindow.
        /// </summary>
        public QuerySignInTime( int serviceID, QueryTimeWindow timeWindow ) : base( StatisticsQueries.SiteSignInTime )
        {
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Service, serviceID ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.TimeWindow, timeWindow ) );
        }

        /// <summary>
        /// Appends Service, then the formula as an int.
        /// </summary>
        public QuerySignInTime(int serviceID, ServiceTimeFormula serviceTimeFormula) : base( StatisticsQueries.SiteSignInTime )
        {
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Service,serviceID ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.ServiceTimeFormula, (int)serviceTimeFormula ) );
        }
        
        /// <summary>
        /// Deprecated constructor.
        /// </summary>
        [Obsolete("This constructor is deprecated. Use 'QuerySignInTime(int serviceID, ServiceTimeFormula serviceTimeFormula, QueryTimeWindow timeWindow)' instead.", true)]
        public QuerySignInTime(int serviceID, ServiceTimeFormula serviceTimeFormula, int timeWindow) : base( StatisticsQueries.SiteSignInTime )
        {
            // The order is Service, ServiceTimeFormula, TimeWindow. This is the reverse of the
            // window and formula order in QueryReadyTime, so code that reads these entries by
            // position sees a different layout.
            QueryTimeWindow qtw = new QueryTimeWindow( TimeWindow.NMinutes, timeWindow );

            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Service, serviceID ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.ServiceTimeFormula, (int)serviceTimeFormula ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.TimeWindow, qtw ) );
        }
                
        /// <summary>
        /// Yields Service, ServiceTimeFormula and then TimeWindow, matching the deprecated integer
        /// form above.
        /// </summary>
        public QuerySignInTime( int serviceID, ServiceTimeFormula serviceTimeFormula, QueryTimeWindow timeWindow ) : base( StatisticsQueries.SiteSignInTime )
        {
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.Service, serviceID ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.ServiceTimeFormula, (int)serviceTimeFormula ) );
            this.CriteriaList.Add( new StatisticsQueryCriteria( QueryCriteriaType.TimeWindow, timeWindow ) );
        }
    }
}
