using System.Collections.Concurrent;

namespace Dortarix.QuareVex.General.Throttling
{
  /// <summary>
  /// Throttling policy interface.
  /// </summary>
  public interface IThrottlingPolicy
  {
    /// <summary>
    /// Gets or sets the policy identifier.
    /// </summary>
    int Id { get; set; }

    /// <summary>
    /// Gets or sets the policy name.
    /// </summary>
    string Name { get; set; }

    /// <summary>
    /// Gets or sets the policy type.
    /// </summary>
    ThrottlingPolicyType PolicyType { get; set; }

    /// <summary>
    /// Gets or sets a value indicating if the policy is the system default.
    /// </summary>
    bool IsDefault { get; set; }

    /// <summary>
    /// Gets all the request configuration items. 
    /// If a specific request type configuration isn't defined then default settings are-applied.
    /// </summary>
    ConcurrentDictionary<RequestType, IThrottlingConfiguration> ConfigurationList { get; }
  }
}
