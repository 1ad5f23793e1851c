using System;

namespace Dortarix.QuareVex.General.Throttling
{
  using Dortarix.QuareVex.General.Throttling.Data;

  /// <summary>
  /// Instance throttling manager interface.
  /// </summary>
  [System.Runtime.InteropServices.ComVisible(false)]
  public interface IInstanceThrottlingManager : IDisposable
  {
    /// <summary>
    /// Gets the user polices data layer.
    /// </summary>
    IThrottlingUserPoliciesDataLayer UserDataLayer { get; }

    /// <summary>
    /// Gets the gate set.
    /// </summary>
    GateSet InstanceGateSet { get; }

    /// <summary>
    /// Add or update the gates associated to an agent user.
    /// </summary>
    /// <param name="userId">The agent identifier.</param>
    /// <param name="persist">A value indicating if the gates should be persisted to the configured storage (<see cref="InstanceThrottlingManager.Configuration"/>).</param>
    void AddOrUpdateUserGate(int userId, bool persist);

    /// <summary>
    /// Add or update the gates associated to an user.
    /// </summary>
    /// <param name="userId">The user identifier.</param>
    /// <param name="policyId">The policy identifier.</param>
    /// <param name="persist">A value indicating if the gates should be persisted to the configured storage (<see cref="InstanceThrottlingManager.Configuration"/>).</param>
    void AddOrUpdateUserGate(int userId, int policyId, bool persist);

    /// <summary>
    /// Gets the first gate with quota availability.
    /// </summary>
    /// <param name="request">The request.</param>
    IThrottlingGate GetFrontGate(IRequest request);

    /// <summary>
    /// Gets the user front gate.
    /// </summary>
    /// <param name="request">The request.</param>
    IThrottlingGate GetUserFrontGate(IRequest request);

    /// <summary>
    /// Load the user gates.
    /// </summary>
    void LoadUserPolicies();
  }
}
