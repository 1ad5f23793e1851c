/*
 * Maps legacy statistics names onto the numeric values of StatisticsVariable and
 * StatisticsQueryParameter, either as int constants or as enum members set from those values.
 * Every type here carries Obsolete with error set to true, so any source that names one of them
 * fails to compile. What remains is a lookup from each legacy name to its current code.
 */
using System;

namespace Dortarix.QuareVex.General.Statistics.Serialization
{
    // Code tables of the legacy query classes. Each code takes the value of the
    // StatisticsVariable or StatisticsQueryParameter member of the same meaning.

    [Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
    public static class StatisticsQueryType
    {
        /// <summary>
        /// Each constant is the enum value cast to int at compile time. Code built against it holds
        /// the number itself and picks up a changed StatisticsVariable value only when rebuilt.
        /// </summary>
        public const int AgentsNotReady = (int)StatisticsVariable.AgentsNotReady;
        /// <summary>
        /// The legacy name AgentsStateCount takes the code of AgentStateCount, without the plural.
        /// </summary>
        public const int AgentsStateCount = (int)StatisticsVariable.AgentStateCount;
        public const int AlertingTime = (int)StatisticsVariable.AlertingTime;
        public const int AllAgentsAvailableTime = (int)StatisticsVariable.AllAgentsAvailableTime;
        public const int AllAgentsNames = (int)StatisticsVariable.AllAgentsNames;
        public const int AllAgentsNotReady = (int)StatisticsVariable.AllAgentsNotReady;
        public const int AllAgentsNotReadyTime = (int)StatisticsVariable.AllAgentsNotReadyTime;
        public const int AllAgentsState = (int)StatisticsVariable.AllAgentsState;
        public const int AllAgentsTalkTime = (int)StatisticsVariable.AllAgentsTalkTime;
        public const int AllAgentsWaitingTime = (int)StatisticsVariable.AllAgentsWaitingTime;
        public const int AllAgentsWrapUpTime = (int)StatisticsVariable.AllAgentsWrapUpTime;
        public const int AllServicesNames = (int)StatisticsVariable.AllServicesNames;
        public const int AnswerDelayTime = (int)StatisticsVariable.AnswerDelayTime;
        /// <summary>
        /// These members carry the type name as a prefix but follow the same mapping.
        /// </summary>
        public const int StatisticsQueryType_AbandonedDelayTime = (int)StatisticsVariable.AbandonedDelayTime;
        public const int StatisticsQueryType_AgentsAvailable = (int)StatisticsVariable.AgentsAvailable;
        public const int StatisticsQueryType_AgentsLogged = (int)StatisticsVariable.AgentsLogged;
        public const int StatisticsQueryType_AgentsReady = (int)StatisticsVariable.AgentsReady;
    }

    [Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
    public enum StatisticsQueryVariable
    {
        /// <summary>
        /// This name does not follow its code, which is AllAgentsStateServicesList.
        /// </summary>
        QueryAgentsReadyServicesList = StatisticsVariable.AllAgentsStateServicesList,
        QueryAgentsSignedIn = StatisticsVariable.AgentsSignedIn,
        QueryAllAgentsAlertingTime = StatisticsVariable.AllAgentsAlertingTime,
        QueryAllAgentsInteractionsAbandoned = StatisticsVariable.AllAgentsInteractionsAbandoned,
        QueryAllAgentsInteractionsHandled = StatisticsVariable.AllAgentsInteractionsHandled,
        QueryAllocationRatio = StatisticsVariable.AllocationRatio,
        QueryOutOfResourcesThreshold = StatisticsVariable.OutOfResourcesThreshold,
        QueryQueuePosition = StatisticsVariable.QueuePosition,
        /// <summary>
        /// Takes the plain WrapUpTime code, which is also held by
        /// Constants.StatisticsGroupID.QUERY_TYPEID_WRAPUP_TIME.
        /// </summary>
        QuerySiteWrapUpTime = StatisticsVariable.WrapUpTime,
        QuerySkillsAvailable = StatisticsVariable.SkillsAvailable
    }

    [Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
    public enum StatisticsQueryCriteriaType
    {
        AgentID = StatisticsQueryParameter.AgentID,
        ServiceID = StatisticsQueryParameter.ServiceID,
        /// <summary>
        /// Takes the ServicesList parameter code. The prefixed enum below has no member for this
        /// code or for State.
        /// </summary>
        ServiceIDsList = StatisticsQueryParameter.ServicesList,
        ServiceTimeFormula = StatisticsQueryParameter.ServiceTimeFormula,
        ServiceType = StatisticsQueryParameter.ServiceType,
        ServiceTypeFormula = StatisticsQueryParameter.ServiceTypeFormula,
        SiteID = StatisticsQueryParameter.SiteID,
        State = StatisticsQueryParameter.State,
        TeamID = StatisticsQueryParameter.TeamID,
        TimeWindow = StatisticsQueryParameter.TimeWindow
    }

    [Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
    public enum StatisticsQueryCriteriaTypes
    {
        /// <summary>
        /// The prefixed spelling holds the same codes as StatisticsQueryCriteriaType, for eight of
        /// its ten members.
        /// </summary>
        StatisticsQueryCriteriaType_AgentID = StatisticsQueryParameter.AgentID,
        StatisticsQueryCriteriaType_ServiceID = StatisticsQueryParameter.ServiceID,
        StatisticsQueryCriteriaType_ServiceTimeFormula = StatisticsQueryParameter.ServiceTimeFormula,
        StatisticsQueryCriteriaType_ServiceType = StatisticsQueryParameter.ServiceType,
        StatisticsQueryCriteriaType_ServiceTypeFormula = StatisticsQueryParameter.ServiceTypeFormula,
        StatisticsQueryCriteriaType_SiteID = StatisticsQueryParameter.SiteID,
        StatisticsQueryCriteriaType_TeamID = StatisticsQueryParameter.TeamID,
        StatisticsQueryCriteriaType_TimeWindow = StatisticsQueryParameter.TimeWindow
    }

    [Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
    public enum StatSigCriteriaType
    {
        /// <summary>
        /// Agent, service, site and time window take the same parameter codes as in the enums
        /// above.
        /// </summary>
        SIGCRIT_AGENT = StatisticsQueryParameter.AgentID,
        SIGCRIT_SERVICE = StatisticsQueryParameter.ServiceID,
        SIGCRIT_SITE = StatisticsQueryParameter.SiteID,
        SIGCRIT_TIMEWINDOW = StatisticsQueryParameter.TimeWindow,
        /// <summary>
        /// SIGCRIT_FORUMLA_USED takes the ServiceTimeFormula parameter code.
        /// </summary>
        SIGCRIT_FORUMLA_USED = StatisticsQueryParameter.ServiceTimeFormula,
        SIGCRIT_MIN_ALERTING_SECS = StatisticsQueryParameter.MinAlertingSeconds,
        SIGCRIT_MAX_ALERTING_SECS = StatisticsQueryParameter.MaxAlertingSeconds,
        /// <summary>
        /// Both SLA members share the AfterSLA value. They compare equal, a switch cannot list them
        /// as separate cases, and turning the value back into a name cannot tell which was meant.
        /// </summary>
        SIGCRIT_INTX_ABAN_SLA = StatisticsQueryParameter.AfterSLA,
        SIGCRIT_INTX_HANDLED_SLA = StatisticsQueryParameter.AfterSLA
    }

    [Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
    public static class Constants
    {
        /// <summary>
        /// Marked obsolete on its own as well as through the class that contains it.
        /// </summary>
        [Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
        public static class StatisticsGroupID
        {
            /// <summary>
            /// Mixes statistic codes (QUERY_TYPEID_) with parameter codes (PARAM_TYPEID_) in one
            /// class; only the prefix shows which enum a value came from.
            /// </summary>
            public const int QUERY_TYPEID_SUPERVISOR_HELP_TIME = (int)StatisticsVariable.SupervisorHelpTime;
            public const int QUERY_TYPEID_TALK_TIME = (int)StatisticsVariable.TalkTime;
            public const int QUERY_TYPEID_WAITING_TIME = (int)StatisticsVariable.WaitingTime;
            public const int QUERY_TYPEID_WRAPUP_TIME = (int)StatisticsVariable.WrapUpTime;
            public const int PARAM_TYPEID_AGENT_ID = (int)StatisticsQueryParameter.AgentID;
            public const int PARAM_TYPEID_SERVICE_ID = (int)StatisticsQueryParameter.ServiceID;
            public const int PARAM_TYPEID_SERVICE_TIME_FORMULA = (int)StatisticsQueryParameter.ServiceTimeFormula;
            public const int PARAM_TYPEID_SITE_ID = (int)StatisticsQueryParameter.SiteID;
            /// <summary>
            /// The minutes in the name are not checked here; the value is simply the TimeWindow
            /// parameter code.
            /// </summary>
            public const int PARAM_TYPEID_TIME_WINDOW_IN_MINUTES = (int)StatisticsQueryParameter.TimeWindow;
        }
    }
}
