using System;
using System.Threading;
using System.Threading.Tasks;

namespace Dortarix.Tools.ExtensionMethods
{
    /// <summary>
    /// Extension methods for the System.Task object
    /// </summary>
    public static class TaskExtension
    {

        /// <summary>
        /// -1 milliseconds.<para>Use with RunScheduled to execute only once</para>
        /// </summary>
        public static readonly TimeSpan MinusOne = TimeSpan.FromMilliseconds(-1);

        /// <summary>
        /// Executes an action once per period, until triggering cancellation token.
        /// </summary>
        /// <param name="action">
        /// Thread action.
        /// It should receive a cancellation token, that will be triggered if someone ever calls the cancellationToken passed to RunScheduled method
        /// </param>
        /// <param name="period">Period between consecutive executions of the action</param>
        /// <param name="cancellationToken">Cancellation token</param>
        public static async Task RunScheduled(Action<CancellationToken> action, TimeSpan period, CancellationToken cancellationToken)
        {
            // Starts immediately, with no initial delay.
            await RunScheduled(action, TimeSpan.Zero, period, cancellationToken);
        }

        /// <summary>
        /// Executes an action once per period, until triggering cancellation token.
        /// </summary>
        /// <param name="action">
        /// Task action.
        /// It should receive a cancellation token, that will be triggered if someone ever calls the cancellationToken passed to RunScheduled method
        /// </param>
        /// <param name="dueTime">
        /// Amount of time to delay before starting. Note: Once Started, period will control the timing.
        /// </param>
        /// <param name="period">Period between consecutive executions of the task. Pass MinusOne to execute only once.</param>
        /// <param name="cancellationToken">Cancellation token</param>
        public static async Task RunScheduled(Action<CancellationToken> action, TimeSpan dueTime, TimeSpan period, CancellationToken cancellationToken)
        {
            if (dueTime < TimeSpan.Zero)
            {
                throw new ArgumentOutOfRangeException(nameof(dueTime));
            }

            // -1 milliseconds is the only negative period allowed, and it means run once.
            if (period < TimeSpan.Zero && period != MinusOne)
            {
                throw new ArgumentOutOfRangeException(nameof(period));
            }

            // The initial delay throws TaskCanceledException if cancellation happens during the
            // wait.
            if (dueTime > TimeSpan.Zero && !cancellationToken.IsCancellationRequested)
            {
                await Task.Delay(dueTime, cancellationToken);
            }

            while (!cancellationToken.IsCancellationRequested)
            {
                // Execute Action on a separated thread
                await Task.Run(() => action(cancellationToken), cancellationToken);

                // if period is -1 then we should quit after the first execution
                if (period == MinusOne)
                {
                    break;
                }

                // if period is 0 or more we should start again
                if (cancellationToken.IsCancellationRequested)
                {
                    break;
                }

                // Cancelling during the wait ends the loop with TaskCanceledException rather than
                // a normal return.
                await Task.Delay(period, cancellationToken);

            }
        }
    }

}
