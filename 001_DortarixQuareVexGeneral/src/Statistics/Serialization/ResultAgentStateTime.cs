/*
 * Holds an agent state or not-ready reason with a time in seconds, and formats them for display.
 */
using System;

namespace Dortarix.QuareVex.General.Statistics.Serialization {
    [Serializable()]
  [Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
  public class ResultAgentStateTime : IResultAgentStateTime {

    public ResultAgentStateTime() {
      // Invalid State/Reason
      StateOrReason = -1;
    }

    /// <summary>
    /// Time stays 0 under the parameterless constructor.
    /// </summary>
    public ResultAgentStateTime(object stateOrReason, long time) {
      this.StateOrReason = stateOrReason;
      this.Time = time;
    }

    public object StateOrReason { get; set; }

    public long Time { get; set; }

    /// <summary>
    /// Not an override, so it runs only when called through a ResultAgentStateTime reference. For
    /// example, state 2 and time 30 give " -&gt; ( ST/NRR: 2  t: 30s )".
    /// </summary>
    public string ToString()
    {
      return " -> ( ST/NRR: " + StateOrReason + "  t: " + Time + "s )";
    }

  }
}
