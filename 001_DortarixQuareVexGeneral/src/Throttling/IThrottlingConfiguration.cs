using Dortarix.QuareVex.General.Throttling.Data;
using System;

namespace Dortarix.QuareVex.General.Throttling
{
  /// <summary>
  /// Throttling configuration interface.
  /// </summary>
  public interface IThrottlingConfiguration
  {
    /// <summary>
    /// Maximum number of concurrent requests that could be executed by this gate.
    /// If value is -1 then no limit is set.
    /// </summary>
    int MaxConcurrentRequests { get; set; }

    /// <summary>
    /// Maximum number of requests that could be executed by this gate within a time window.
    /// If value is -1 then no limit is set.
    /// </summary>
    int MaxRequestsPerTimeWindow { get; set; }

    /// <summary>
    /// Time window.
    /// </summary>
    TimeSpan TimeWindow { get; set; }
  }
}
