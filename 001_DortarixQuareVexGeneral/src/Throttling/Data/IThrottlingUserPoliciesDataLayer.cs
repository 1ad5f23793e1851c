using System.Collections.Concurrent;

namespace Dortarix.QuareVex.General.Throttling.Data
{
  /// <summary>
  /// Throttling user policies data layer interface.
  /// </summary>
  public interface IThrottlingUserPoliciesDataLayer
  {
    /// <summary>
    /// Load the catalog.
    /// </summary>
    ConcurrentDictionary<int, int> Load();

    /// <summary>
    /// Create the specified user and policy.
    /// </summary>
    /// <param name="userId">The user identifier.</param>
    /// <param name="policyId">The policy identifier.</param>
    void Create(int userId, int policyId);

    /// <summary>
    /// Update the specified user and policy.
    /// </summary>
    /// <param name="userId">The user identifier.</param>
    /// <param name="policyId">The policy identifier.</param>
    bool Update(int userId, int policyId);

    /// <summary>
    /// Delete the specified user.
    /// </summary>
    /// <param name="userId">The user identifier.</param>
    bool Delete(int userId);

    /// <summary>
    /// Create or update the user and policy.
    /// </summary>
    /// <param name="userId">The user identifier.</param>
    /// <param name="policyId">The policy identifier.</param>
    void CreateOrUpdate(int userId, int policyId);
  }
}
