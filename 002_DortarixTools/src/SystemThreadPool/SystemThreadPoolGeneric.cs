/*
 * Runs a pool of dedicated worker threads that grows and shrinks between set limits and takes
 * elements from a store kept by a subclass. EnqueueElement stores an element through InsertElement
 * and signals a shared wait handle. Each worker wakes on that handle and calls Process; when it
 * gets no work it marks itself idle and waits again, and it leaves the pool if it is above
 * MaxThreads or has stayed idle through an exit window. A control thread wakes every
 * MinIdleTimeWindow milliseconds to add threads in steps and to open that exit window. ThreadCount
 * and ThreadsInExecution are shared counters changed with Interlocked, and WorkCompleteEvent is
 * set when the executing count drops to zero; Dispose uses this to drain work before stopping. A
 * subclass must call Init before elements are enqueued.
 */
using Dortarix.Tools.Trace;
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Threading;
namespace Dortarix.Tools.SystemThreadPool
{

#region SystemThreadPoolBase

    /// <summary>
    /// Generic pool, values are filled from outside
    /// </summary>
    public abstract class SystemThreadPoolBase<ElementType>
    {
        #region Class declaration and auxiliar methods

        /// <summary>
        /// NewElementAutoResetEvent
        /// </summary>
        protected class NewElementAutoResetEvent : INewElementEvent, IDisposable
        {
            #region INewElementEvent implementation

            /// <summary>
            /// Handle
            /// </summary>
            public WaitHandle Handle { get { return are; } }

            /// <summary>
            /// NewElement
            /// </summary>
            public void NewElement()
            {
                NewElement(1);
            }

            /// <summary>
            /// NewElement
            /// </summary>
            public void NewElement(int count)
            {
                // The count is not used. Set releases at most one waiting thread, and several Set
                // calls made before anyone waits leave the event signalled only once, so one
                // wakeup may have to cover several elements.
                are.Set();
            }

            #endregion INewElementEvent implementation

            #region ICloseable implementation

            /// <summary>
            /// Close
            /// </summary>
            public void Dispose()
            {
                // The null check makes a second Dispose do nothing, and clearing the field makes
                // Handle return null afterwards.
                if (are != null)
                {
                    are.Close();
                    are = null;
                }
            }

            #endregion ICloseable implementation

            #region Constructor

            /// <summary>
            /// Constructor
            /// </summary>
            public NewElementAutoResetEvent()
            {
                // Created unsignalled, so workers block until the first NewElement.
                are = new AutoResetEvent(false);
            }

            #endregion Constructor

            #region Private members

            /// <summary>
            /// Are
            /// </summary>
            private AutoResetEvent are;

            #endregion Private members
        }

        /// <summary>
        /// NewElementSempahore
        /// </summary>
        protected class NewElementSempahore : INewElementEvent, IDisposable
        {
            #region INewElementEvent implementation

            /// <summary>
            /// Handle
            /// </summary>
            public WaitHandle Handle { get { return semaphore; } }

            /// <summary>
            /// NewElement
            /// </summary>
            public void NewElement()
            {
                NewElement(1);
            }

            /// <summary>
            /// NewElement
            /// </summary>
            public void NewElement(int count)
            {
                // Raises the semaphore count by count, so that many waits succeed, one per waiting
                // thread. For example, three enqueues give three wakeups even when the workers
                // start waiting only after the releases.
                semaphore.Release(count);
            }

            #endregion INewElementEvent implementation

            #region ICloseable implementation

            /// <summary>
            /// Close
            /// </summary>
            public void Dispose()
            {
                if (semaphore != null)
                {
                    semaphore.Close();
                    semaphore = null;
                }
            }

            #endregion ICloseable implementation

            #region Constructor

            /// <summary>
            /// Constructor
            /// </summary>
            public NewElementSempahore()
            {
                // Starts at zero with the largest possible maximum, so the count tracks signals
                // not yet taken, and Release throws only if the count would pass int.MaxValue.
                semaphore = new Semaphore(0, int.MaxValue);
            }

            #endregion Constructor

            #region Private members

            /// <summary>
            /// Semaphore
            /// </summary>
            private Semaphore semaphore;

            #endregion Private members
        }

        /// <summary>
        /// INewElementEvent
        /// </summary>
        protected interface INewElementEvent : IDisposable
        {
            /// <summary>
            /// Handle
            /// </summary>
            WaitHandle Handle { get; }

            /// <summary>
            /// NewElement
            /// </summary>
            void NewElement();

            /// <summary>
            /// NewElement
            /// </summary>
            void NewElement(int count);
        }

        #endregion Class declaration and auxiliar methods

        #region Protected members

        #region Properties

        /// <summary>
        /// Trace
        /// </summary>
        protected TraceClientBase Trace
        {
            get { return _trace; }
            set
            {
                _trace = value;
                // Assigning a non-null trace writes the current settings. In the constructor this
                // runs after the settings are stored but before Name is set, so those lines are
                // written with no name prefix.
                if (value != null)
                {
                    WriteLine(Level.Info, Name + "Settings:");
                    WriteLine(Level.Info, Name + "MinThreads: ", MinThreads.ToString());
                    WriteLine(Level.Info, Name + "MaxIdleTime: ", MaxIdleTime.ToString());
                    WriteLine(Level.Info, Name + "MinIdleThreads: ", MinIdleThreads.ToString());
                    WriteLine(Level.Info, Name + "MaxThreads: ", MaxThreads.ToString());
                    WriteLine(Level.Info, Name + "MinIdleTimeWindow: ", MinIdleTimeWindow.ToString());
                    WriteLine(Level.Info, Name + "AlwaysAssureMinIdleThreads: ", AlwaysAssureMinIdleThreads.ToString());
                }
            }
        }
        private TraceClientBase _trace;

        /// <summary>
        /// Name
        /// </summary>
        protected string Name { get; set; }

        /// <summary>
        /// ThreadsInExecution
        /// </summary>
        public int ThreadsInExecution;

        /// <summary>
        /// ThreadCount
        /// </summary>
        public int ThreadCount;

        /// <summary>
        /// Off by default. When a subclass returns true, workers record their start time in
        /// ThreadsWorkingTime, and the control thread reports any worker that has been busy for
        /// more than a second.
        /// </summary>
        public virtual bool PrintLongRunThreads => false;
        #endregion Properties

        #region Members

        /// <summary>
        /// InsertElement
        /// </summary>
        /// <param name="element"></param>
        protected abstract void InsertElement(ElementType element);

        /// <summary>
        /// Process: True if we could process an element.
        /// </summary>
        /// <returns></returns>
        protected abstract bool Process();

        #endregion Members

        #endregion Protected members

        #region Private members

        #region Thread builder/destroyer

        /// <summary>
        /// AddThread
        /// </summary>
        private void AddThread()
        {
            // The lock keeps ThreadList and ThreadCount consistent with RemoveThread and with the
            // shutdown loop in Dispose.
            lock (ThreadList)
            {
                Thread thread = new Thread(InternalProcessNewElement);

                // The thread starts before it is listed and counted, so its first ThereIsWorkToDo
                // and Process can run while ThreadCount still leaves it out. If it tries to remove
                // itself that early, RemoveThread blocks on this lock until the Add is done.
                thread.Start();

                ThreadList.Add(thread);

                Interlocked.Increment(ref ThreadCount);
            }
        }

        /// <summary>
        /// RemoveThread
        /// </summary>
        /// <param name="thread"></param>
        private void RemoveThread(Thread thread)
        {
            lock (ThreadList)
            {
                // Remove returns false when the thread is already gone, so ThreadCount drops only
                // once even when a worker removes itself and Dispose also removes it.
                if (ThreadList.Remove(thread))
                {
                    Interlocked.Decrement(ref ThreadCount);
                }
            }
        }

        /// <summary>
        /// ControlThreadTimer
        /// </summary>
        private Thread ControlThreadTimer { get; set; }

        /// <summary>
        /// InExitWindow
        /// </summary>
        private bool InExitWindow { get; set; }

        /// <summary>
        /// Inited
        /// </summary>
        private bool Inited { get; set; }

        /// <summary>
        /// WorkTerminate
        /// </summary>
        private bool WorkTerminate { get; set; }

        /// <summary>
        /// ThreadList
        /// </summary>
        private List<Thread> ThreadList { get; set; }

        /// <summary>
        /// ThreadsWorkingTime
        /// </summary>
        private ConcurrentDictionary<Thread, DateTime> ThreadsWorkingTime = new ConcurrentDictionary<Thread, DateTime>();

        #endregion Thread builder/destroyer

        #region Members

        /// <summary>
        /// ElementHandle
        /// </summary>
        private INewElementEvent ElementHandle { get; set; }

        /// <summary>
        /// TerminateEvent
        /// </summary>
        private ManualResetEvent TerminateEvent { get; set; }

        /// <summary>
        /// WaitHandles
        /// </summary>
        private WaitHandle[] WaitHandles { get; set; }

        /// <summary>
        /// WorkCompleteEvent
        /// </summary>
        protected AutoResetEvent WorkCompleteEvent { get; set; }

        /// <summary>
        /// WaitingSinceLastVerification
        /// </summary>
        private bool WaitingSinceLastVerification { get; set; }

        /// <summary>
        /// MinThreads
        /// </summary>
        protected int MinThreads { get; set; }

        /// <summary>
        /// MaxIdleTime
        /// </summary>
        private int MaxIdleTime { get; set; }

        /// <summary>
        /// MinIdleThreads
        /// </summary>
        private int MinIdleThreads { get; set; }

        /// <summary>
        /// MaxThreads
        /// </summary>
        private int MaxThreads { get; set; }

        /// <summary>
        /// MinIdleTimeWindow
        /// </summary>
        private int MinIdleTimeWindow { get; set; }

        /// <summary>
        /// AlwaysAssureMinIdleThreads
        /// </summary>
        private bool AlwaysAssureMinIdleThreads { get; set; }

        /// <summary>
        /// ThreadsStep
        /// </summary>
        private int ThreadsStep { get; set; }

        #endregion Members

        #region Constructor

        /// <summary>
        /// Constructor
        /// </summary>
        protected SystemThreadPoolBase(string name, TraceClientBase trace, int minThreads, int maxIdleTime, int minIdleThreads, int maxThreads, int minIdleTimeWindow, INewElementEvent elementHandle, bool alwaysAssureMinIdleThreads, int threadsStep)
        {
            // Parameters
            this.ElementHandle = elementHandle;
            // Only stores the settings; no threads start until a subclass calls Init.
            this.MinThreads = minThreads;
            this.MaxIdleTime = maxIdleTime;
            this.MinIdleThreads = minIdleThreads;
            this.MaxThreads = maxThreads;
            this.MinIdleTimeWindow = minIdleTimeWindow;
            this.AlwaysAssureMinIdleThreads = alwaysAssureMinIdleThreads;
            this.ThreadsStep = threadsStep;
            // Trace is assigned after the settings so that its setter logs the values just stored.
            this.Trace = trace;
            this.Name = name;
        }

        #endregion Constructor

        #endregion Private members

        #region Public methods

        /// <summary>
        /// EnqueueElement: Work with events is better than with Monitor.Wait().
        /// With Wait(), we don't need the queue object
        /// (we clean the queue directly in InternalProcessNewElement()).
        /// </summary>
        /// <param name="element"></param>
        public void EnqueueElement(ElementType element)
        {
            // Relies on Init having run, because WorkCompleteEvent is created only there. The
            // element is stored before the signal so that a worker woken by NewElement finds it in
            // Process.
            InsertElement(element);

            // Clears any completion left set by an earlier WorkComplete, so WorkCompleteEvent does
            // not report the pool as finished while this element is pending.
            WorkCompleteEvent.Reset();
            ElementHandle.NewElement();
        }

        /// <summary>
        /// UpdateMinThreads
        /// </summary>
        /// <param name="value"></param>
        public void UpdateMinThreads(int value)
        {
            // Logs the value held before the change.
            WriteLine(Level.Info, Name, "UpdateConfiguration MinThreads: ", MinThreads.ToString());
            try
            {
                // Value
                this.MinThreads = value;

                // Init if
                if (this.Inited)
                {
                    // Before Init the new minimum is only stored, and Init later creates that many
                    // threads. After Init, threads are added one at a time until ThreadCount
                    // reaches the minimum; raising it from 2 to 5 adds three. Lowering it removes
                    // nothing here; idle workers leave later through the exit window.
                    while (this.MinThreads - this.ThreadCount > 0)
                    {
                        AddThread();
                    }
                }
            }
            catch (Exception e)
            {
                // An exception from starting a thread is logged, not rethrown.
                WriteLine(Level.Error, Name, "UpdateConfiguration: ", e.ToString());
            }
        }

        /// <summary>
        /// UpdateMinIdleThreads
        /// </summary>
        /// <param name="value"></param>
        public void UpdateMinIdleThreads(int value)
        {
            // Logs the value held before the change.
            WriteLine(Level.Info, Name, "UpdateConfiguration MinIdleThreads: ", MinIdleThreads.ToString());
            try
            {
                // Value
                this.MinIdleThreads = value;
            }
            catch (Exception e)
            {
                WriteLine(Level.Error, Name, "UpdateConfiguration: ", e.ToString());
            }
        }

        /// <summary>
        /// UpdateMaxIdleTime
        /// </summary>
        /// <param name="value"></param>
        public void UpdateMaxIdleTime(int value)
        {
            WriteLine(Level.Info, Name, "UpdateConfiguration MaxIdleTime: ", value.ToString());
            try
            {
                // Value
                this.MaxIdleTime = value;
            }
            catch (Exception e)
            {
                WriteLine(Level.Error, Name, "UpdateConfiguration: ", e.ToString());
            }
        }

        /// <summary>
        /// UpdateMaxThreads
        /// </summary>
        /// <param name="value"></param>
        public void UpdateMaxThreads(int value)
        {
            WriteLine(Level.Info, Name, "UpdateConfiguration MaxThreads: ", value.ToString());
            try
            {
                // Value
                this.MaxThreads = value;

                // Init if
                if (this.Inited)
                {
                    // Threads are removed by the workers themselves. Signalling diff elements
                    // wakes idle workers, which find nothing to process and then leave because
                    // ThreadCount exceeds MaxThreads. For example, 8 threads and a new maximum of
                    // 5 signals 3; the auto-reset handle gives only one wakeup whatever the count.
                    int diff = this.ThreadCount - this.MaxThreads;
                    if (diff > 0)
                    {
                        this.ElementHandle.NewElement(diff);
                    }
                }
            }
            catch (Exception e)
            {
                WriteLine(Level.Error, Name, "UpdateConfiguration: ", e.ToString());
            }
        }

        /// <summary>
        /// UpdateMinIdleTimeWindow
        /// </summary>
        /// <param name="value"></param>
        public void UpdateMinIdleTimeWindow(int value)
        {
            // Logs the value held before the change.
            WriteLine(Level.Info, Name, "UpdateConfiguration MinIdleTimeWindow: ", MinIdleTimeWindow.ToString());
            try
            {
                // Value
                this.MinIdleTimeWindow = value;
            }
            catch (Exception e)
            {
                WriteLine(Level.Error, Name, "UpdateConfiguration: ", e.ToString());
            }
        }

        /// <summary>
        /// UpdateThreadsStep
        /// </summary>
        /// <param name="value"></param>
        public void UpdateThreadsStep(int value)
        {
            WriteLine(Level.Info, Name, "UpdateConfiguration ThreadsStep: ", value.ToString());
            // The control thread reads this on its next growth step.
            this.ThreadsStep = value;
        }

        #endregion Public methods

        #region ICloseable implementation

        /// <summary>
        /// Close, by default and for backward-compatibility it waits until
        /// all the queue is processed. If this is not desired, use Close(false).
        /// </summary>
        public void Dispose()
        {
            // The parameterless form drains outstanding work first.
            Dispose(true);
        }
        public virtual void Dispose(bool processAllBefore)
        {
            // The whole shutdown runs inside one try, so a failure part way through is logged and
            // the remaining steps are skipped.
            try
            {
                // Check
                if (!this.Inited)
                    return;

                // The wait happens before WorkTerminate is set, while workers still take elements.
                // With false, elements not yet taken stay in the store.
                if (processAllBefore)
                    LockUntilProcessAll();

                // Stop threads
                this.WorkTerminate = true;
                // TerminateEvent is manual-reset, so once set it releases every worker's WaitAny
                // and the control thread's WaitOne and stays signalled. Each woken worker then
                // sees WorkTerminate and exits its loop.
                TerminateEvent.Set();

                // Stop control segment
                if (!ControlThreadTimer.Join(1000))
                    ControlThreadTimer.Abort();

                ControlThreadTimer = null;

                // Close threads
                while (true)
                {
                    // Next
                    Thread thread = null;
                    // Each pass reads the first listed thread under the lock but joins it outside
                    // the lock, because an exiting worker takes the same lock in RemoveThread and
                    // would otherwise block the join.
                    lock (this.ThreadList)
                    {
                        if (this.ThreadList.Count == 0)
                            break;

                        thread = this.ThreadList[0];
                    }

                    try
                    {
                        // Waits up to one second per thread before aborting. Exceptions from Join
                        // or Abort are swallowed so the loop moves on to the next thread.
                        if (!thread.Join(1000))
                            thread.Abort();
                    }
                    catch
                    {
                    }

                    // Remove thread
                    RemoveThread(thread);
                }

                // Handle
                this.ElementHandle.Dispose();

                // Terminate
                TerminateEvent.Close();

                // Work
                WorkCompleteEvent.Close();
            }
            catch (Exception e)
            {
                WriteLine(Level.Error, Name, "Dispose: ", e.ToString());
            }
        }
        
        /// <summary>
        /// Init
        /// </summary>
        protected virtual void Init()
        {
            // Objects
            TerminateEvent = new ManualResetEvent(false);
            // Auto-reset, so each Set releases a single waiting LockUntilProcessAll caller and
            // then clears itself.
            WorkCompleteEvent = new AutoResetEvent(false);
            // Index 0 is the element signal and index 1 is termination; workers wait on both so
            // that Dispose can wake them without an element.
            WaitHandles = new WaitHandle[2] { ElementHandle.Handle, TerminateEvent };
            // Starting true stops the control thread from growing the pool on its first check,
            // unless a worker has already set the flag false.
            WaitingSinceLastVerification = true;

            // Create List
            ThreadList = new List<Thread>();

            // Create min threads
            for (int i = 0; i < MinThreads; i++)
            {
                // These MinThreads workers start at once, and each counts as executing until its
                // first Process call returns false.
                AddThread();
            }

            // Thread that will control if it is necessary to compute more threads
            ControlThreadTimer = new Thread(ControlThreads);
            // Inited is set before the control thread starts so that its first cycle is not
            // skipped; from here on the Update methods and Dispose act on live threads.
            Inited = true;
            // The hosting instance is read on the calling thread and passed to the control thread,
            // which reapplies it on every cycle.
            ControlThreadTimer.Start(HostingHelper.GetInstanceFromContext());
        }

        /// <summary>
        /// LockUntilProcessAll
        /// </summary>
        protected void LockUntilProcessAll()
        {
            // Before Init there is nothing to wait for, so the method returns at once.
            if (!this.Inited)
                return;

            // The extra signal makes a worker run Process and WorkComplete even when nothing is
            // pending, so the event is set again. The wait then ends once ThreadsInExecution
            // reaches zero, and for the queue pool once the queue is also empty; it has no
            // timeout.
            WorkCompleteEvent.Reset();
            ElementHandle.NewElement();

            WorkCompleteEvent.WaitOne();
        }

        #endregion ICloseable implementation

        #region Private methods

        /// <summary>
        /// ControlThreads
        /// </summary>
        private void ControlThreads(object instance)
        {
            // Each cycle first waits MinIdleTimeWindow milliseconds on TerminateEvent. The loop
            // ends only on termination or a thread abort; other exceptions are logged and the next
            // cycle runs.
            while (true)
            {
                try
                {
                    // Is it terminated?
                    if (this.TerminateEvent.WaitOne(this.MinIdleTimeWindow))
                    {
                        WriteLine(Level.Verbose, "ControlThreads terminate");
                        break;
                    }

                    // Set Instance
                    HostingHelper.SetInstanceContext(instance as string);

                    // Check it is inited
                    if (!this.Inited)
                    {
                        // The checks are skipped until Init marks the pool ready. After that, each
                        // cycle opens the exit window, which the first idle worker to time out
                        // consumes, and counts idle threads as ThreadCount minus
                        // ThreadsInExecution.
                        continue;
                    }

                    // Are we in the exit window?
                    this.InExitWindow = true;

                    // Verify active threads
                    int idle = this.ThreadCount - this.ThreadsInExecution;

                    // The system is overflowed
                    if (idle < this.MinIdleThreads && !this.WaitingSinceLastVerification)
                    {
                        // The pool grows only when fewer threads than MinIdleThreads are idle and
                        // no worker has set WaitingSinceLastVerification since the last cycle; the
                        // flag is cleared at the end of every cycle. For example, 6 threads with 5
                        // executing and MinIdleThreads 2 leaves 1 idle, so the pool grows if 6 is
                        // below MaxThreads.
                        if (this.ThreadCount < this.MaxThreads)
                        {
                            // Adds at most ThreadsStep threads, capped by the room left. With
                            // MaxThreads 10, ThreadCount 8 and ThreadsStep 4, min(2, 4) gives 2
                            // new threads.
                            int threadsAdded = Math.Min(this.MaxThreads - this.ThreadCount, ThreadsStep);
                            WriteLine(Level.Verbose, Name, "Increase threads to ", (this.ThreadCount + threadsAdded).ToString(), " (executing: ", this.ThreadsInExecution.ToString(), ")");

                            // Create threads
                            for (int i = 0; i < threadsAdded; i++)
                            {
                                AddThread();
                            }
                        }
                        else
                        {
                            // At the cap the pool only logs a warning, and elements wait until a
                            // worker is free.
                            WriteLine(Level.Warning, Name, "Max threads reached: ", this.ThreadCount.ToString(), " (executing: ", this.ThreadsInExecution.ToString(), ")");
                        }
                    }

                    // Check long threads
                    try
                    {
                        // Clone and check
                        List<Thread> threadListCopy = new List<Thread>(this.ThreadsWorkingTime.Keys);
                        // Iterates over a snapshot of the keys because workers add and remove
                        // entries at the same time. The dictionary is filled only when
                        // PrintLongRunThreads is true, and failures here are ignored so that they
                        // never stop the resizing.
                        foreach (var item in threadListCopy)
                        {
                            PrintThreadStats(item, "Thread is already running for {0} ms.");
                        }
                    }
                    catch
                    {
                    }

                    // Next waiting
                    this.WaitingSinceLastVerification = false;
                }
                catch (ThreadAbortException)
                {
                    // Ends the loop when Dispose aborts a control thread that did not finish
                    // within its one-second join.
                    WriteLine(Level.Info, Name, "ControlThreads: Thread ended");
                    break;
                }
                catch (Exception e)
                {
                    WriteLine(Level.Error, Name, "ControlThreads: ", e.ToString());
                }
            }
        }

        /// <summary>
        /// InternalProcessNewElement
        /// </summary>
        private void InternalProcessNewElement()
        {
            // Each worker counts itself as executing first, then keeps calling Process while it
            // returns true; on false it marks itself idle and waits for a signal.
            try
            {
                // Begin
                ThereIsWorkToDo();

                // WorkTerminate is checked only between Process calls and after each wakeup, so a
                // worker finishes its current element before leaving.
                while (!this.WorkTerminate)
                {
                    try
                    {
                        // Extract
                        bool doWork = Process();
                        // False means nothing was processed, or, in the queue pool, that one
                        // element was processed and the thread should wait for its next signal.
                        if (!doWork)
                        {
                            CleanThreadStats(Thread.CurrentThread, "Thread takes {0} ms");
                            // Marks this thread idle before any exit or wait, so
                            // ThreadsInExecution and WorkCompleteEvent reflect it.
                            WorkComplete();

                            // Must decrease the threads?
                            int diff = this.ThreadCount - this.MaxThreads;
                            // A worker above MaxThreads leaves instead of waiting. After
                            // MaxThreads is lowered from 8 to 5, each worker that reaches this
                            // point leaves until ThreadCount is 5.
                            if (diff > 0)
                            {
                                WriteLine(Level.Verbose, Name, "Decrease threads to ", (this.ThreadCount - 1).ToString(), " (executing: ", this.ThreadsInExecution.ToString(), ")");
                                RemoveThread(Thread.CurrentThread);
                                // Returns directly, skipping the cleanup at the end of the method,
                                // because WorkComplete has already run for this thread.
                                return;
                            }

                            // With AlwaysAssureMinIdleThreads false, going idle holds back growth
                            // on the next control cycle, since an idle thread was just available.
                            // With true, the flag is cleared, so idle workers never hold back
                            // growth.
                            this.WaitingSinceLastVerification = !this.AlwaysAssureMinIdleThreads;

                            // Wait for a new element
                            while (0x102 == WaitHandle.WaitAny(WaitHandles, this.MaxIdleTime))
                            {
                                // Are we in the exit window?
                                if (this.InExitWindow)
                                {
                                    // Reset out of the exit window
                                    this.InExitWindow = false;

                                    // Decrease threads?
                                    int threadsInExecution = this.ThreadCount - this.ThreadsInExecution;
                                    // Inside the wait loop, once the control thread has opened the
                                    // exit window, the first worker here closes it. The local
                                    // holds the idle count, not the executing one. The worker
                                    // leaves if idle threads exceed MinIdleThreads and ThreadCount
                                    // exceeds MinThreads; for example, 6 threads with 1 executing,
                                    // MinIdleThreads 2 and MinThreads 3 gives 5 idle, so one
                                    // leaves.
                                    if (threadsInExecution > this.MinIdleThreads && this.ThreadCount > this.MinThreads)
                                    {
                                        WriteLine(Level.Verbose, Name, "Decrease threads to ", (this.ThreadCount - 1).ToString(), " (executing: ", this.ThreadsInExecution.ToString(), ")");
                                        RemoveThread(Thread.CurrentThread);
                                        // Like the earlier exit, this skips the closing
                                        // WorkComplete because the thread was already marked idle.
                                        return;
                                    }
                                }
                            }

                            // Start again
                            ThereIsWorkToDo();
                        }
                    }
                    catch (Exception e)
                    {
                        // Errors from Process are logged and the loop goes on. The thread keeps
                        // its executing count, so it calls Process again without a new
                        // ThereIsWorkToDo.
                        WriteLine(Level.Error, Name, "InternalProcessNewElement: ", e.ToString());
                    }
                }

                // Out of the thread
                CleanThreadStats(Thread.CurrentThread, "Thread takes {0} ms");
                // Reached only once WorkTerminate is set. This WorkComplete balances the
                // ThereIsWorkToDo that ran after the last wakeup, and the later RemoveThread in
                // Dispose finds the thread already gone.
                WorkComplete();
                RemoveThread(Thread.CurrentThread);
            }
            catch (Exception e)
            {
                WriteLine(Level.Error, Name, "InternalProcessNewElement: ", e.ToString());
            }
        }

        /// <summary>
        /// CleanThreadStats
        /// </summary>
        private bool CleanThreadStats(Thread t, string message)
        {
            // Statistics are kept only when PrintLongRunThreads is on.
            if (!this.PrintLongRunThreads)
                return false;

            DateTime value;
            // Removes the thread's start time and logs the run if it lasted more than a second;
            // returns true only when a line was written.
            return ThreadsWorkingTime.TryRemove(t, out value)
                && WriteThreadStats(t, value, message, false);
        }

        private bool PrintThreadStats(Thread t, string message)
        {
            DateTime value;
            // Reads without removing, so a thread that is still working is reported again on each
            // control cycle.
            return ThreadsWorkingTime.TryGetValue(t, out value)
                && WriteThreadStats(t, value, message, true);
        }

        /// <summary>
        /// WriteThreadStats
        /// </summary>
        private bool WriteThreadStats(Thread t, DateTime threadStartDate, string message, bool printStack)
        {
            try
            {
                TimeSpan diff = DateTime.Now - threadStartDate;

                // Wait more than 1000 milliseconds
                if (diff.TotalMilliseconds > 1000)
                {
                    // Write data
                    string printStackString = string.Empty;
                    // The message's {0} receives the elapsed milliseconds, for example 2500 after
                    // two and a half seconds; runs of 1000 ms or less are not logged.
                    WriteLine(Level.Info, Name, string.Format(message, diff.TotalMilliseconds), printStackString);

                    return true;
                }

                return false;
            }
            catch
            {
                // Any failure in formatting or tracing returns false instead of throwing into the
                // caller.
                return false;
            }
        }

        /// <summary>
        /// ThereIsWorkToDo
        /// </summary>
        private void ThereIsWorkToDo()
        {
            // Work time
            if (this.PrintLongRunThreads)
            {
                // AddOrUpdate overwrites an older start time, so each stretch of work is timed
                // from its own start.
                ThreadsWorkingTime.AddOrUpdate(
                    Thread.CurrentThread,
                    DateTime.Now,
                    (t, d) => { return DateTime.Now; });
            }

            // Count
            Interlocked.Increment(ref ThreadsInExecution);
            // Counting the thread as executing and clearing the completion signal means
            // LockUntilProcessAll cannot finish while this thread is working.
            WorkCompleteEvent.Reset();
        }

        /// <summary>
        /// WorkComplete
        /// </summary>
        protected virtual void WorkComplete()
        {
            // Only the thread that brings the count to zero sets the event, which releases a
            // waiting LockUntilProcessAll caller.
            int result = Interlocked.Decrement(ref ThreadsInExecution);
            if (result == 0)
                WorkCompleteEvent.Set();
        }

        /// <summary>
        /// Write a console line.
        /// </summary>
        private void WriteLine(Level level, params string[] toWrite)
        {
            // Write to the Trace
            if (this.Trace != null)
                this.Trace.WriteAll(level, toWrite);
        }

        #endregion Private methods
    }
    #endregion SystemThreadPoolBase

#region SystemThreadPoolGeneric

    /// <summary>
    /// This pool is used for processing elements in real time, so it uses AutoResetEvent.
    /// </summary>
    public abstract class SystemThreadPoolGeneric<ElementType> : SystemThreadPoolBase<ElementType>
    {
        /// <summary>
        /// SystemThreadPoolGeneric
        /// </summary>
        protected SystemThreadPoolGeneric(string name, TraceClientBase trace, int minThreads, int maxIdleTime, int minIdleThreads, int maxThreads, int minIdleTimeWindow, int threadsStep)
            : base(name, trace, minThreads, maxIdleTime, minIdleThreads, maxThreads, minIdleTimeWindow, new NewElementAutoResetEvent(), false, threadsStep)
        {
        }

    }
    #endregion SystemThreadPoolGeneric

    #region SystemThreadPoolQueue

    /// <summary>
    /// This pool is used for processing elements before the exit of the program (to not lost elements queued).
    /// It waits for new elements with a semaphore, so each queued element signals one waiting thread.
    /// </summary>
    public abstract class SystemThreadPoolQueue<ElementType> : SystemThreadPoolBase<ElementType>
    {
        /// <summary>
        /// SystemThreadPoolQueue
        /// </summary>
        protected SystemThreadPoolQueue(string name, TraceClientBase trace, int minThreads, int maxIdleTime, int minIdleThreads, int maxThreads, int minIdleTimeWindow, int threadsStep)
            : base(name, trace, minThreads, maxIdleTime, minIdleThreads, maxThreads, minIdleTimeWindow, new NewElementSempahore(), true, threadsStep)
        {
            // Create the queue
            this.queue = new Queue<ElementType>();
        }

        /// <summary>
        /// Queue object.
        /// </summary>
        public readonly Queue<ElementType> queue;

        /// <summary>
        /// Object to lock/unlock the queue.
        /// </summary>
        public readonly object queueMutex = new object();

        /// <summary>
        /// CDispose
        /// </summary>
        public void CDispose()
        {
            // Same as Dispose(), so queued elements are processed before the threads stop.
            this.Dispose();
        }

        /// <summary>
        /// ProcessElement
        /// </summary>
        protected abstract void ProcessElement(ElementType element);

        /// <summary>
        /// Process: True if we could process an element.
        /// </summary>
        /// <returns></returns>
        protected override bool Process()
        {
            // Extract from the queue
            ElementType element;
            // The lock covers only the dequeue; ProcessElement runs outside it so that other
            // workers can dequeue at the same time.
            lock (queueMutex)
            {
                // Are there elements?
                if (this.queue.Count == 0)
                {
                    // Process returns false here and also after processing, so each worker handles
                    // one element per wakeup and the semaphore, released once per enqueue, hands
                    // out the rest; three enqueues release three waits.
                    return false;
                }

                // Extract
                element = this.queue.Dequeue();
            }

            // Process
            ProcessElement(element);

            // Wait for the next signal
            return false;
        }

        /// <summary>
        /// InsertElement
        /// </summary>
        /// <param name="element"></param>
        protected override void InsertElement(ElementType element)
        {
            lock (queueMutex)
            {
                // Uses the same mutex as Process and WorkComplete because Queue is not
                // thread-safe; outside code that uses the public queue must lock queueMutex too.
                this.queue.Enqueue(element);
            }
        }

        /// <summary>
        /// WorkComplete
        /// </summary>
        protected override void WorkComplete()
        {
            // Completion needs both zero executing threads and an empty queue, so Dispose(true)
            // returns only after every queued element has been taken. For example, if the last
            // executing thread finishes while 2 elements remain, result is 0 and queueCount is 2,
            // so no signal is sent.
            int result = Interlocked.Decrement(ref ThreadsInExecution);

            int queueCount;
            lock (queueMutex)
            {
                queueCount = this.queue.Count;
            }

            if (result == 0 && queueCount == 0)
                WorkCompleteEvent.Set();
        }
    }
    #endregion SystemThreadPoolQueue
}
