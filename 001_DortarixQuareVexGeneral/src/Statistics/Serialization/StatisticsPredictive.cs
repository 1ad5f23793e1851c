/*
 * Predictive dialing figures: call-setup attempt counts and averages, plus per-business-outcome
 * timings keyed by name. Lookups fall back to a session-weighted mean over all outcomes when a
 * name is unknown.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis;

namespace Dortarix.QuareVex.General.Statistics.Serialization {
    [Serializable()]
    [Obsolete("This interface is deprecated. Use DataProvider ServicePredictiveSessionsSDPDT to create queries to StatisticsService.", true)]
    public class StatisticsPredictive : IStatisticsPredictive {

    /// <summary>
    /// Backs only the obsolete BusinessOutcomes property.
    /// </summary>
    private Hashtable businessOutcomes = new Hashtable();
    /// <summary>
    /// Starts non-null. Replacing it with null through the setter makes the lookups below throw.
    /// </summary>
    private Dictionary<string, StatisticsBusinessOutcome> statisticsBusinessOutcomes = new Dictionary<string, StatisticsBusinessOutcome>();

    public StatisticsPredictive() {
    }

    public StatisticsPredictive(StatisticsExceptionError error, string message) {
      NotReadyToAnswerException = new StatisticsException(error, message);
    }

    public int AgentsReady { get; set; }

    public double AverageCallSetupBusy { get; set; }

    public double AverageCallSetupConnected { get; set; }

    public double AverageCallSetupFax { get; set; }

    public double AverageCallSetupInvalidNumber { get; set; }

    public double AverageCallSetupNoAnswer { get; set; }

    public double AverageCallSetupVoiceMail { get; set; }

    [Obsolete ("Replace BusinessOutcomes by StatisticsBusinessOutcomes.", true)]
    public Hashtable BusinessOutcomes {
      get { return businessOutcomes; }
      set { businessOutcomes = value; }
    }

    // %age of calls that are connected by Manager with CallSetup
    public double ConnectedCallsPercentage {
      get {
        // Sums all six attempt kinds, and returns 0.0 when every count is zero so that the
        // division is never by zero.
        if (TriesBusy + TriesConnected + TriesFax + TriesInvalidNumber + TriesNoAnswer + TriesVoiceMail != 0) {
          // Returns a fraction, not a number out of 100. For example, 30 connected out of 40 tries
          // in total gives 0.75.
          return (double)TriesConnected / (double)(TriesBusy + TriesConnected + TriesFax + TriesInvalidNumber + TriesNoAnswer + TriesVoiceMail);
        }
        return 0.0;
      }
    }

    public StatisticsException NotReadyToAnswerException { get; set; }

    public int NuisanceInteractions { get; set; }

    [SuppressMessage("Microsoft.Usage", "CA2227:CollectionPropertiesShouldBeReadOnly", Justification = "Set is used by Statistics to create query result.")]
    public Dictionary<string, StatisticsBusinessOutcome> StatisticsBusinessOutcomes {
      get { return statisticsBusinessOutcomes; }
      set { statisticsBusinessOutcomes = value; }
    }

    public int TriesBusy { get; set; }

    public int TriesConnected { get; set; }

    public int TriesFax { get; set; }

    public int TriesInvalidNumber { get; set; }

        public int TriesNoAnswer { get; set; }

        public int TriesVoiceMail { get; set; }

    /// <summary>
    /// Session-weighted mean of AverageTime. For example, outcomes with 2 sessions at 10 and 3
    /// sessions at 20 give (20 + 60) / 5 = 16.
    /// </summary>
    private double GetAverageTimeForAllBusinessOutcomes {
      get {
        double weight = 0;
        int totalSessions = 0;

        foreach (var stat in statisticsBusinessOutcomes.Values) {
          totalSessions += stat.NumberOfSessions;
          weight += (stat.NumberOfSessions * stat.AverageTime);
        }

        // With no outcomes, or with every count at zero, the result is 0.0 rather than NaN.
        return totalSessions == 0 ? 0.0 : weight / totalSessions;
      }
    }

    public double GetAverageTime(string businessOutcome) {
      // Dictionary keys cannot be null, so null is looked up as the empty-string key.
      if (businessOutcome == null) {
        businessOutcome = string.Empty;
      }

      StatisticsBusinessOutcome stat;

      // A missing key or a null entry falls back to the all-outcome weighted mean.
      return statisticsBusinessOutcomes.TryGetValue(businessOutcome, out stat) && stat != null ? stat.AverageTime : GetAverageTimeForAllBusinessOutcomes;
    }

    public double GetAverageTimeAfterTyped(string businessOutcome) {
      if (businessOutcome == null) {
        businessOutcome = string.Empty;
      }

      StatisticsBusinessOutcome stat;

      // The fallback is the same session-weighted mean of AverageTime, not of
      // AverageTimeAfterTyped.
      return statisticsBusinessOutcomes.TryGetValue(businessOutcome, out stat) && stat != null ? stat.AverageTimeAfterTyped : GetAverageTimeForAllBusinessOutcomes;
    }
  }
}
