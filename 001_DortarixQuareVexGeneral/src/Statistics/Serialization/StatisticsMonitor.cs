/*
 * Snapshot of agent and session counts, or an error when statistics could not answer.
 */
using System;

namespace Dortarix.QuareVex.General.Statistics.Serialization {
  [Serializable()]
  public class StatisticsMonitor : IStatisticsMonitor {

    public StatisticsMonitor() {
    }

    /// <summary>
    /// Counts stay 0 and only the exception is filled.
    /// </summary>
    public StatisticsMonitor(StatisticsExceptionError error, string message) {
      NotReadyToAnswerException = new StatisticsException(error, message);
    }

    public int AgentsBusy { get; set; }

    public int AgentsReady { get; set; }

    public StatisticsException NotReadyToAnswerException { get; set; }

    public int SessionsAssigned { get; set; }

    public int SessionsDistributing { get; set; }

    public int SessionsStarting { get; set; }

  }
}
