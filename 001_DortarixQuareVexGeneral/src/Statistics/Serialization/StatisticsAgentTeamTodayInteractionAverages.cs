/*
 * Carries today's interaction averages for an agent and for its team, or an error instead.
 */
using System;

namespace Dortarix.QuareVex.General.Statistics.Serialization {
    [Serializable()]
    [Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
    public class StatisticsAgentTeamTodayInteractionAverages : IStatisticsAgentTeamTodayInteractionAverages {

    public StatisticsAgentTeamTodayInteractionAverages() {
    }

    /// <summary>
    /// Both averages stay null when this error constructor is used.
    /// </summary>
    public StatisticsAgentTeamTodayInteractionAverages(StatisticsExceptionError error, string message) {
      NotReadyToAnswerException = new StatisticsException(error, message);
    }

    public IStatisticsTodayIteractionAverages Agent { get; set; }

    public StatisticsException NotReadyToAnswerException { get; set; }

    public IStatisticsTodayIteractionAverages Team { get; set; }

  }
}
