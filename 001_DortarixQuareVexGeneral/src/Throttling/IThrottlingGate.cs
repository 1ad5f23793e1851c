using System;
using System.Collections.Generic;

namespace Dortarix.QuareVex.General.Throttling
{
  /// <summary>
  /// Throttling gate interface.
  /// </summary>
  public interface IThrottlingGate : IDisposable
  {
    /// <summary>
    /// Gets the gate name.
    /// </summary>
    string Name { get; }

    /// <summary>
    /// Try to enqueue the request to the gate if quota is available according to the gate configuration.
    /// If the gate is not available then the request is enqueued to process after the following time window or if the gate quota is increased.
    /// The request remains pending (timming out in each window) until its <see cref="WaitHandle"/> is signaled.
    /// </summary>
    bool Enqueue(IRequest request);

    /// <summary>
    /// Release the gate quota.
    /// </summary>
    void ReleaseSemaphore(IRequest request);

    /// <summary>
    /// Gets the expected waiting time will take for a request once enqueued to execute.
    /// </summary>
    double ExpectedWaitingTime { get; }

    /// <summary>
    /// Takeover the queue reservations of another gate.
    /// </summary>
    /// <param name="throttlingGate">The other gate whose pending queue must be cleared and transferred to this gate queue.</param>
    IEnumerable<IRequest> Takeover(IThrottlingGate throttlingGate);

    /// <summary>
    /// Gets the request statistics.
    /// </summary>
    IRequestExecutionStatistics RequestStatistics { get; }

    /// <summary>
    /// Gets the current usage of allowed concurrent requests.
    /// </summary>
    int SemaphoreUsage { get; }
  }
}
