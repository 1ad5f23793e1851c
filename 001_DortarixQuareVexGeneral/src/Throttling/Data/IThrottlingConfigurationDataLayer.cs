namespace Dortarix.QuareVex.General.Throttling.Data
{
  /// <summary>
  /// Throttling configuration data layer interface.
  /// </summary>
  public interface IThrottlingConfigurationDataLayer
  {
    /// <summary>
    /// Load the configuration.
    /// </summary>
    IThrottlingPolicy Load();

    /// <summary>
    /// Create the specified configuration.
    /// </summary>
    /// <param name="requestType">The request type.</param>
    /// <param name="configuration">The configuration.</param>
    void Create(RequestType requestType, IThrottlingConfiguration configuration);

    /// <summary>
    /// Update the specified configuration.
    /// </summary>
    /// <param name="requestType">The request type.</param>
    /// <param name="configuration">The configuration.</param>
    bool Update(RequestType requestType, IThrottlingConfiguration configuration);
  }
}
