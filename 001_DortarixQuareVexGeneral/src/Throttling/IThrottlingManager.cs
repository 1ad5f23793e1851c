using System;

namespace Dortarix.QuareVex.General.Throttling
{
  /// <summary>
  /// Throttling manager interface.
  /// </summary>
  [System.Runtime.InteropServices.ComVisible(false)]
  public interface IThrottlingManager : IDisposable
  {
    /// <summary>
    /// Indicates if an instance gate should be automatically added when requesting for a queue in an unregistered instance.
    /// If value is false then the request will be aborted with an exceeded gate quota exception.
    /// </summary>
    bool AutoAddInstanceGate { get; set; }

    /// <summary>
    /// Indicates if a user gate should be automatically added when requesting for a queue in a valid registered instance.
    /// If value is false then the request will be aborted with an exceeded gate-set quota exception.
    /// </summary>
    bool AutoAddUserGate { get; set; }

    /// <summary>
    /// Add or update the gates associated to an instance.
    /// </summary>
    /// <param name="instanceName">The instance name.</param>
    /// <param name="persist">A value indicating if the gates should be persisted to the configured storage (<see cref="ThrottlingManager.Configuration"/>).</param>
    void AddOrUpdateInstanceGate(string instanceName, bool persist);

    /// <summary>
    /// Add or update the gates associated to an instance.
    /// </summary>
    /// <param name="instanceName">The instance name.</param>
    /// <param name="policyId">The policy identifier of the gate.</param>
    /// <param name="persist">A value indicating if the gates should be persisted to the configured storage (<see cref="ThrottlingManager.Configuration"/>).</param>
    void AddOrUpdateInstanceGate(string instanceName, int policyId, bool persist);

    /// <summary>
    /// Add the gates associated to users.
    /// </summary>
    /// <param name="instanceName">The instance name.</param>
    /// <param name="userId">The user identifier.</param>
    /// <param name="persist">A value indicating if the gates should be persisted to the configured storage (<see cref="ThrottlingManager.Configuration"/>).</param>
    void AddUserGate(string instanceName, int userId, bool persist);

    /// <summary>
    /// Add the gates associated to users.
    /// </summary>
    /// <param name="instanceName">The instance name.</param>
    /// <param name="userId">The user identifier.</param>
    /// <param name="policyId">The policy identifier.</param>
    /// <param name="persist">A value indicating if the gates should be persisted to the configured storage (<see cref="ThrottlingManager.Configuration"/>).</param>
    void AddUserGate(string instanceName, int userId, int policyId, bool persist);

    /// <summary>
    /// Enqueue a request.
    /// </summary>
    /// <remarks>
    /// If the specified instance is invalid or there is no gate-set with space in queue then the request is aborted with a time out exception.
    /// </remarks>
    /// <param name="request">The request.</param>
    bool Enqueue(IRequest request);
  }
}
