namespace Dortarix.QuareVex.General.Throttling
{
  /// <summary>
  /// Types of requests.
  /// </summary>
  public enum RequestType
  {
    /// <summary>
    /// Represents an agent login request.
    /// </summary>
    Agent = 0,

    /// <summary>
    /// Represents an agent channel login request.
    /// </summary>
    AgentSession,

    /// <summary>
    /// Represents an non-agent login request.
    /// </summary>
    Session,

    /// <summary>
    /// Represents a CTX request.
    /// </summary>
    Call,

    /// <summary>
    /// Represents a message request.
    /// </summary>
    Message,

    /// <summary>
    /// Represents a service request.
    /// </summary>
    Service,

    /// <summary>
    /// Represents a OneSocket read request.
    /// </summary>
    OneSocketRead,

    /// <summary>
    /// Represents a OneSocket write request.
    /// </summary>
    OneSocketWrite,

    /// <summary>
    /// Represents a unknown request.
    /// </summary>
    None
  }

  /// <summary>
  /// Type of policies.
  /// </summary>
  public enum ThrottlingPolicyType
  {
    /// <summary>
    /// System policy.
    /// </summary>
    SystemPolicy = 0,

    /// <summary>
    /// Instance policy.
    /// </summary>
    InstancePolicy,

    /// <summary>
    /// User policy.
    /// </summary>
    UserPolicy
  }

  /// <summary>
  /// Throttling constants.
  /// </summary>
  public static class ThrottlingConstants
  {
    /// <summary>
    /// Default policy identifier.
    /// </summary>
    public const int DefaultPolicyId = -1;

    /// <summary>
    /// Unlimited.
    /// </summary>
    public const int Unlimited = -1;
  }
}
