using System;

namespace Dortarix.QuareVex.General.Throttling
{
  /// <summary>
  /// Throttling request interface.
  /// </summary>
  public interface IRequest
  {
    /// <summary>
    /// Gets the unique request identifier.
    /// </summary>
    long Id { get; }

    /// <summary>
    /// Gets the instance name (organization unique name).
    /// </summary>
    string Instance { get; }

    /// <summary>
    /// Gets the user identifier (agent, administrator or supervisor).
    /// </summary>
    int UserId { get; }

    /// <summary>
    /// Gets the user name
    /// </summary>
    string UserName { get; }

    /// <summary>
    /// Gets the request type.
    /// </summary>
    RequestType RequestType { get; }

    /// <summary>
    /// Gets the request timeout
    /// </summary>
    int RequestTimeout { get; }

    /// <summary>
    /// Gets the creation date.
    /// </summary>
    DateTime CreationDate { get; }

    /// <summary>
    /// Sets or gets the start execution date.
    /// </summary>     
    DateTime StartExecution { get; }

    /// <summary>
    /// Sets or gets the end execution date.
    /// </summary>
    DateTime EndExecution { get; }

    /// <summary>
    /// Gets the execution time.
    /// </summary>
    TimeSpan ExecutionTime { get; }

    /// <summary>
    /// Runs the method associated to this request.
    /// </summary>
    void Execute();

    /// <summary>
    /// Invokes the specified callback.
    /// </summary>
    void InvokeCallback(Exception resultException);

    /// <summary>
    /// Pushes the specified gate to the controlling stack.
    /// </summary>
    /// <param name="gate">The gate.</param>
    void PushGate(IThrottlingGate gate);

    /// <summary>
    /// Removes the gate at the top of the controlling stack.
    /// </summary>
    IThrottlingGate PopGate();
  }
}
