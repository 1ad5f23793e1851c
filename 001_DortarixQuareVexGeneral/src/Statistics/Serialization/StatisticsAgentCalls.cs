/*
 * Carries an agent's call counters, or an error if statistics could not answer.
 */
using System;

namespace Dortarix.QuareVex.General.Statistics.Serialization {
    [Serializable()]
    [Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
    public class StatisticsAgentCalls : IStatisticsAgentCalls {

    /// <summary>
    /// Counters stay 0 and the exception stays null.
    /// </summary>
    public StatisticsAgentCalls() {
    }

    /// <summary>
    /// Only the exception is set, and the counters stay 0.
    /// </summary>
    public StatisticsAgentCalls(StatisticsExceptionError error, string message) {
      NotReadyToAnswerException = new StatisticsException(error, message);
    }

    public long Abandoned { get; set; }

    public long Dialed { get; set; }

    public long Handled { get; set; }

    public StatisticsException NotReadyToAnswerException { get; set; }

    public long Rejected { get; set; }

  }
}
