/*
 * Supervisor predictive figures, namely the nuisance ratio and the average agent allocation, or an
 * error. The values are fixed at construction.
 */
using System;
using System.Diagnostics.CodeAnalysis;

namespace Dortarix.QuareVex.General.Statistics.Serialization {
    [Serializable()]
    [Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
    public class StatisticsPredictiveSupervisor : IStatisticsPredictiveSupervisor {

    public StatisticsPredictiveSupervisor(double nuisanceRatio, double averageAgentAllocation) {
      NuisanceRatio = nuisanceRatio;
      AverageAgentAllocation = averageAgentAllocation;
    }

    /// <summary>
    /// Both ratios stay 0.0 and only the exception is set.
    /// </summary>
    public StatisticsPredictiveSupervisor(StatisticsExceptionError error, string message) {
      NotReadyToAnswerException = new StatisticsException(error, message);
    }

    public double AverageAgentAllocation { get; private set; }

    public StatisticsException NotReadyToAnswerException { get; private set; }

    public double NuisanceRatio { get; private set; }
  }
}
