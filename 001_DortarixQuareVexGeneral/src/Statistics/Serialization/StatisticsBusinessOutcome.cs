/*
 * Per-business-outcome timing and session count. StatisticsPredictive weights AverageTime by
 * NumberOfSessions.
 */
using System;

namespace Dortarix.QuareVex.General.Statistics.Serialization {

  [Serializable()]
  public class StatisticsBusinessOutcome : IStatisticsBusinessOutcome {

    public double AverageTime { get; set; }

    public double AverageTimeAfterTyped { get; set; }

    public int BusinessOutcome { get; set; }

    public StatisticsException NotReadyToAnswerException { get; set; }

    public int NumberOfSessions { get; set; }

  }
}
