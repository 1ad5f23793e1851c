using System.Collections.Concurrent;

namespace Dortarix.QuareVex.General.Throttling.Data
{
  /// <summary>
  /// Throttling instance policies data layer interface.
  /// </summary>
  public interface IThrottlingInstancePoliciesDataLayer
  {
    /// <summary>
    /// Load the catalog.
    /// </summary>
    ConcurrentDictionary<string, int> Load();

    /// <summary>
    /// Create the specified instance and policy.
    /// </summary>
    /// <param name="instance">The instance.</param>
    /// <param name="policyId">The policy identifier.</param>
    void Create(string instance, int policyId);

    /// <summary>
    /// Update the specified instance and policy.
    /// </summary>
    /// <param name="instance">The instance.</param>
    /// <param name="policyId">The policy identifier.</param>
    bool Update(string instance, int policyId);

    /// <summary>
    /// Delete the specified instance.
    /// </summary>
    /// <param name="instance">The instance.</param>
    bool Delete(string instance);

    /// <summary>
    /// Create or update the instance and policy.
    /// </summary>
    /// <param name="instance">The instance.</param>
    /// <param name="policyId">The policy identifier.</param>
    void CreateOrUpdate(string instance, int policyId);
  }
}
