/*
 * Maps each legacy statistics code name to an int taken from the StatisticsVariable or
 * StatisticsQueryParameter enum, so the two tables keep no numbers of their own. Both classes
 * carry Obsolete with error set to true, so any reference to them is a compile error rather than a
 * warning.
 */
using System;
using Dortarix.QuareVex.General.Statistics;

namespace Subsystem
{
    // Code tables of the oldest legacy query classes (Statistics.cs), valued as
    // StatisticsVariable and StatisticsQueryParameter.

    [Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
    public static class StatisticsQueries
    {
        /// <summary>
        /// Casting an enum member gives a compile-time constant, so code built against these fields
        /// holds the number itself and keeps the old value until rebuilt if the enum changes.
        /// </summary>
        public const int MediaOutcome = (int)StatisticsVariable.MediaOutcome;
        public const int NotReadyTime = (int)StatisticsVariable.NotReadyTime;
        public const int NuisanceRatio = (int)StatisticsVariable.NuisanceRatio;
        public const int OutboundCallsPower = (int)StatisticsVariable.OutboundCallsPower;
        public const int OutboundCallsPredictive = (int)StatisticsVariable.OutboundCallsPredictive;
        public const int OutboundCallsRetention = (int)StatisticsVariable.OutboundCallsRetention;
        public const int OutboundCallsRouting = (int)StatisticsVariable.OutboundCallsRouting;
        public const int QueueLength = (int)StatisticsVariable.QueueLength;
        public const int ReadyTime = (int)StatisticsVariable.ReadyTime;
        public const int ServiceLevel = (int)StatisticsVariable.ServiceLevel;
        public const int SessionOutcome = (int)StatisticsVariable.SessionOutcome;
        /// <summary>
        /// The legacy name differs here: SiteSignInTime carries the value of
        /// StatisticsVariable.SignInTime.
        /// </summary>
        public const int SiteSignInTime = (int)StatisticsVariable.SignInTime;
    }

    [Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
    public static class QueryCriteriaType
    {
        /// <summary>
        /// Agent, Service and Site drop the ID suffix of the parameter members they take their
        /// values from.
        /// </summary>
        public const int Agent = (int)StatisticsQueryParameter.AgentID;
        public const int Service = (int)StatisticsQueryParameter.ServiceID;
        public const int ServiceLevelFormula = (int)StatisticsQueryParameter.ServiceLevelFormula;
        public const int ServiceLevelType = (int)StatisticsQueryParameter.ServiceLevelType;
        public const int ServiceTimeFormula = (int)StatisticsQueryParameter.ServiceTimeFormula;
        public const int Site = (int)StatisticsQueryParameter.SiteID;
        public const int TimeWindow = (int)StatisticsQueryParameter.TimeWindow;
    }
}
