namespace Dortarix.QuareVex.General.Throttling
{
  /// <summary>
  /// Request execution statistics interface.
  /// </summary>
  public interface IRequestExecutionStatistics
  {
    /// <summary>
    /// Save the execution time
    /// </summary>
    void SaveExecutionTime(IRequest request);

    /// <summary>
    /// Gets the average execution time
    /// </summary>
    double AverageExecutionTime { get; }
  }
}
