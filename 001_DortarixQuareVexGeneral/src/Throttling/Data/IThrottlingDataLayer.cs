using Dortarix.Tools.DB;

using System;
using System.Collections.Generic;

namespace Dortarix.QuareVex.General.Throttling.Data
{
  /// <summary>
  /// Data Source enumeration.
  /// </summary>
  [Flags]
  public enum DataSources
  {
    /// <summary>
    /// No data source defined.
    /// </summary>
    None = 0b_0000,

    /// <summary>
    /// Policy data source.
    /// </summary>
    Policy = 0b_0001,

    /// <summary>
    /// Instance policy data source.
    /// </summary>
    InstancePolicies = 0b_0010,

    /// <summary>
    /// User policy data source.
    /// </summary>
    UserPolicies = 0b_0100
  }

  /// <summary>
  /// Throttling data layer interface.
  /// </summary>
  public interface IThrottlingDataLayer : IDisposable
  {
    /// <summary>
    /// Load all policies.
    /// </summary>
    /// <returns>The list of policies.</returns>
    IList<IThrottlingPolicy> EagerLoad();

    /// <summary>
    /// Load the specified policy.
    /// </summary>
    /// <param name="policyId">The policy identifier.</param>
    /// <returns>The specified policy or a new <see cref="ThrottlingPolicy"/> object defined as default policy.</returns>
    IThrottlingPolicy LoadPolicy(int policyId);

    /// <summary>
    /// Create a policy.
    /// </summary>
    /// <param name="policy">The policy to create.</param>
    /// <returns>The <see cref="ThrottlingPolicy.Id"/>    value.</returns>
    int CreatePolicy(IThrottlingPolicy policy);

    /// <summary>
    /// Update the specified policy.
    /// </summary>
    /// <param name="policy">The policy to update.</param>
    /// <returns>A value indicating if the policy has been updated.</returns>
    bool UpdatePolicy(IThrottlingPolicy policy);

    /// <summary>
    /// Delete the specified policy.
    /// </summary>
    /// <param name="policy">The policy to delete.</param>
    /// <returns>A value indicating if the policy has been deleted.</returns>
    bool DeletePolicy(IThrottlingPolicy policy);

    /// <summary>
    /// Gets the <see cref="IThrottlingInstancePoliciesDataLayer"/> object.
    /// </summary>
    IThrottlingInstancePoliciesDataLayer InstancePolicies { get; }

    /// <summary>
    /// Gets the <see cref="IThrottlingUserPoliciesDataLayer"/> object that corresponds to the specified instance.
    /// </summary>
    /// <returns>The <see cref="IThrottlingUserPoliciesDataLayer"/> object.</returns>
    IThrottlingUserPoliciesDataLayer GetUserPolicies(string instance);

    /// <summary>
    /// Occurs when storage changes are detected.
    /// </summary>
    event EventHandler<DataChangeEventArgs> OnDataChanged;

    /// <summary>
    /// Gets or sets the data change event delay in seconds.
    /// </summary>
    int DataChangeDelay { get; set; }
  }
}
