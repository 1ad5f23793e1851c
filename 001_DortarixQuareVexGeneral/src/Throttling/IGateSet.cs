using System;

namespace Dortarix.QuareVex.General.Throttling
{
  /// <summary>
  /// Gate set interface
  /// </summary>
  public interface IGateSet : IDisposable
  {
    /// <summary>
    /// Gets the gate corresponding to the specified request type (concurrent requests gate, requests per time window gate).
    /// </summary>
    /// <param name="requestType">The request type.</param>
    IDoubleGate GetGate(RequestType requestType);

    /// <summary>
    /// Gets the front gate corresponding to the specified request type.
    /// </summary>
    /// <param name="requestType">The request type.</param>
    IThrottlingGate GetFrontGate(RequestType requestType);
  }
}
