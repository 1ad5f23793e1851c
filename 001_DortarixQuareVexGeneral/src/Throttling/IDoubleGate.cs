using System;

namespace Dortarix.QuareVex.General.Throttling
{
  /// <summary>
  /// Double gate interface.
  /// </summary>
  public interface IDoubleGate : IDisposable
  {
    /// <summary>
    /// Gets the front gate (the gate where the request will be effectively enqueued).
    /// </summary>
    /// <remarks>
    /// Depending on the configuration, this gate can correspond to either <see cref="ConcurrentGate"/>, <see cref="TimeWindowGate"/> or a chaining of both.
    /// </remarks>
    IThrottlingGate FrontGate { get; }

    /// <summary>
    /// Gets the back gate of the list (the gate without time-out and that enqueues a request to the <see cref="FrontGate"/>)
    /// </summary>
    IThrottlingGate BackGate { get; }
  }
}
