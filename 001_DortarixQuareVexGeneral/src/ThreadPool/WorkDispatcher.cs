/*
 * Runs delegates on a background thread pool through one process-wide WorkDispatcher held in the
 * static Dispatcher property. InitWorkDispatcher creates it once, FireAndForget and Execute queue
 * a delegate with its arguments, and ProcessElement later invokes each one on a pool thread and
 * logs calls slower than a second. TerminateWorkDispatcher disposes the instance and clears the
 * property so a later Init call can build a new one. Most static helpers read Dispatcher directly,
 * so they require Init to have run first.
 */
using System;
using System.Diagnostics;
using Dortarix.Tools;
using Dortarix.Tools.SystemThreadPool;
using Dortarix.Tools.Trace;


namespace Dortarix.QuareVex.General.ThreadPool
{
    public class WorkDispatcher : SystemThreadPoolQueue<WorkDispatcher.WorkDispatcherArgs>, IWorkDispatcher
    {
        /// <summary>
        /// One queued unit of work: the delegate plus the argument array passed to DynamicInvoke,
        /// which must match the delegate's parameters in count and type.
        /// </summary>
        public class WorkDispatcherArgs
        {
            public Delegate Method { get; set; }
            public object[] Arguments { get; set; }  
        }

        public override bool PrintLongRunThreads
        {
            get { return true; }
        }

        /// <summary>
        /// Shared singleton; null until InitWorkDispatcher runs and again after
        /// TerminateWorkDispatcher.
        /// </summary>
        public static WorkDispatcher Dispatcher { get; set; }

        protected WorkDispatcher(int workerThreads, int lowMark, int threadLimit, int minIdleTimeWindow, int threadsStep)
            : base("WorkDispatcher".PadRight(27), null, workerThreads, 1000, lowMark, threadLimit, minIdleTimeWindow, threadsStep)
        {
            Init();
            // Registers the health calculation with OneSocket, so it reports on this pool's thread
            // counts.
            OneSocket.OneSocket.HealthFunc = CalculateHealth;
        }

        /// <summary>
        /// Queues on the static Dispatcher, not necessarily on the instance this is called on.
        /// </summary>
        public void Execute(Delegate d, params object[] args)
        {
            FireAndForget(d, args);
        }

        /// <summary>
        /// Percentage of threads not executing, using integer division: 150 threads with 30 busy
        /// gives 100 - 3000 / 150 = 80. Expects a nonzero thread count, since it divides by it.
        /// </summary>
        public static byte CalculateHealth()
        {
            return (byte)(100 - (GetThreadsInExecution() * 100) / GetThreadCount());
        }

        protected override void ProcessElement(WorkDispatcherArgs element)
        {
            DateTime start = DateTime.Now;

            // DynamicInvoke is late-bound, so a wrong argument count or type only shows up here,
            // on the pool thread, and an exception thrown by the method comes back wrapped in a
            // TargetInvocationException.
            element.Method.DynamicInvoke(element.Arguments);
            TimeSpan interval = DateTime.Now - start;

            // The elapsed time includes the whole invocation; only calls over 1000 ms are traced,
            // by method name.
            if (interval.TotalMilliseconds > 1000)
            {
                Trace.WriteAll(Level.Info, "method ", element.Method.Method.Name, " takes ", interval.TotalMilliseconds, " ms");
            }
        }

        #region Static methods

        /// <summary>
        /// Does nothing if a dispatcher already exists, so the first Init call's settings win.
        /// </summary>
        public static void InitWorkDispatcher()
        {
            if (Dispatcher == null)
            {
                Dispatcher = new WorkDispatcher(150, 100, 1000, 500, 20);
            }
        }

        public static void TerminateWorkDispatcher()
        {
            try
            {
                Dispatcher?.Dispose(false);
            }
            catch (Exception e)
            {
                EventViewer.WriteEntry("QuareVex", "WorkDispatcher".PadRight(27) + " Dispose Ex: " + e, EventLogEntryType.Error, 0, 2007);
            }
            finally
            {
                // Clearing the property in finally means a failed Dispose still lets
                // InitWorkDispatcher create a fresh dispatcher.
                Dispatcher = null;
            }
        }

        public static void InitWorkDispatcher(int workerThreads, int lowMark, int threadLimit, int minIdleTimeWindow, int threadsStep)
        {
            if (Dispatcher == null)
            {
                Dispatcher = new WorkDispatcher(workerThreads, lowMark, threadLimit, minIdleTimeWindow, threadsStep);
            }
        }

        public static void FireAndForget(Delegate d, params object[] args)
        {
            // Dispatcher is null before Init or after Terminate, so this call requires an
            // initialized dispatcher.
            Dispatcher.EnqueueElement(new WorkDispatcherArgs { Method = d, Arguments = args });
        }

        public static void SetTracer(TraceClientBase tracer)
        {
            // A null tracer or a missing dispatcher is silently ignored.
            if (Dispatcher != null && tracer != null)
            {
                Dispatcher.Trace = tracer;
            }
        }

        public static int GetThreadCount()
        {
            return Dispatcher.ThreadCount;
        }

        public static int GetThreadsInExecution()
        {
            return Dispatcher.ThreadsInExecution;
        }

        public static bool IsInited()
        {
            return Dispatcher != null;
        }

        public static float InitialThreads
        {
            // Before Init there is no pool to ask, so a fixed 100 is reported.
            get { return IsInited() ? Dispatcher.MinThreads : 100f; }
        }

        /// <summary>
        /// These explicit implementations are reachable only through an IWorkDispatcher reference;
        /// each forwards the new setting to the base pool.
        /// </summary>
        void IWorkDispatcher.UpdateMinThreads(int value)
        {
            base.UpdateMinThreads(value);
        }

        void IWorkDispatcher.UpdateMinIdleThreads(int value)
        {
            base.UpdateMinIdleThreads(value);
        }

        void IWorkDispatcher.UpdateMaxIdleTime(int value)
        {
            base.UpdateMaxIdleTime(value);
        }

        void IWorkDispatcher.UpdateMaxThreads(int value)
        {
            base.UpdateMaxThreads(value);
        }

        void IWorkDispatcher.UpdateMinIdleTimeWindow(int value)
        {
            base.UpdateMinIdleTimeWindow(value);
        }

        void IWorkDispatcher.UpdateThreadsStep(int value)
        {
            base.UpdateThreadsStep(value);
        }
        #endregion

    }
}
