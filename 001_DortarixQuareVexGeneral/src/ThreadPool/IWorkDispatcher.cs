using System;

namespace Dortarix.QuareVex.General.ThreadPool
{
  /// <summary>
  /// DMP object, that is pushed to queue to describe work executed on thread
  /// </summary>
  public interface IWorkDispatcherArgs
  {
    /// <summary>
    /// delegate method pointer to pass a thread handling the pushed work
    /// in a queue
    /// </summary>
    Delegate Method { get; set; }

    /// <summary>
    /// An argument array to pass a thread for input values being a decription
    /// of work.
    /// The thread is responsible for extraction and dispatching.
    /// </summary>
    object[] Arguments { get; set; }
  }

  /// <summary>
  /// DMP work dispatcher
  /// </summary>
  public interface IWorkDispatcher
  {
    /// <summary>
    /// Modifies Min threads parameter of a thread pool
    /// </summary>
    void UpdateMinThreads(int value);

    /// <summary>
    /// Modifies min idle threads parameter of a thread pool
    /// </summary>
    void UpdateMinIdleThreads(int value);

    /// <summary>
    /// Modifies max idle parameter of a thread pool
    /// </summary>
    void UpdateMaxIdleTime(int value);

    /// <summary>
    /// Modifies Max threads parameter of a thread pool
    /// </summary>
    void UpdateMaxThreads(int value);

    /// <summary>
    /// Modifies min idle time window of a thread pool
    /// </summary>
    void UpdateMinIdleTimeWindow(int value);

    /// <summary>
    /// Modifies threads step of a thread pool
    /// </summary>
    void UpdateThreadsStep(int value);

    /// <summary>
    /// Pushes pack of work defined by a method and arguments to
    /// internal queue of a thread pool. The thread pool dequeues IWorkDispatcherArgs elements
    /// and interpret argument list as small packs of work.
    /// </summary>
    void Execute(Delegate d, params object[] args);

  }
}
