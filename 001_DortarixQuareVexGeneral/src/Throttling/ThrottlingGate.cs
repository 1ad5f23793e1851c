/*
 * Limits how many requests pass a gate at once with a SemaphoreSlim, queues the rest in arrival
 * order, and rejects a request when the queue is over its cap or the predicted wait reaches the
 * request's timeout. A request that gets a slot is handed to the work dispatcher. There it pushes
 * this gate onto its own gate stack and either runs, when this is the last gate, or enters the
 * next gate, so it holds a slot in every limited gate of the chain. After the request runs or is
 * rejected, its stacked gates are popped and each releases its slot, which also drains that gate's
 * queue. A replacement gate can take over an old gate's queue, statistics and slot usage, after
 * which the old gate forwards its releases to the replacement.
 */
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis;
using System.Globalization;
using System.Threading;
using Dortarix.Tools.Trace;

namespace Dortarix.QuareVex.General.Throttling
{
    public abstract class ThrottlingGate : IThrottlingGate
    {
        /// <summary>
        /// The cap is checked with &gt;, so a request is still queued when 1000 are waiting and
        /// rejected once 1001 are.
        /// </summary>
        private const int MAX_QUEUE_SIZE = 1000;
        private ConcurrentQueue<IRequest> _requestQueue;

        /// <summary>
        /// Null when the gate was built with a count of zero or less, which makes the gate
        /// unlimited: CheckWait always succeeds and SemaphoreUsage is 0.
        /// </summary>
        private SemaphoreSlim semaphore;
        private Boolean disposed = false;
        private TraceClientBase.WriteAllDelegate writeAllDelegate = null;

        protected const String RequestId = "RID:";
        protected const String Gate = "G:";
        private ThreadPool.IWorkDispatcher workDispatcher;

        protected ConcurrentQueue<IRequest> RequestQueue
        {
            get { return _requestQueue; }
            private set { _requestQueue = value; }
        }

        /// <summary>
        /// Get Requests queued/second
        /// </summary>
        protected abstract Double RequestsPerSecond { get; }

        protected IThrottlingGate NextGate { get; set; }
        private int MaxSemaphoreCount { get; set; }
        protected IThrottlingGate TakeoverGate { get; set; }
        public IRequestExecutionStatistics RequestStatistics { get; private set; }
        public String Name { get; private set; }

        /// <summary>
        /// Semaphore used count!
        /// </summary>
        public int SemaphoreUsage
        {
            get
            {
                // Counts taken slots: with a maximum of 10 and 7 free, usage is 3.
                if (semaphore != null) return (MaxSemaphoreCount - semaphore.CurrentCount);
                else return 0;
            }
        }

        protected void WriteAll(Level level, params object[] toWrite)
        {
            if (writeAllDelegate != null) writeAllDelegate(level, Gate, this.Name.PadRight(60), String.Concat(toWrite));
        }

        protected void TraceRequest(Level level, IRequest request, String action, String message)
        {
            if (request == null) throw new ArgumentNullException("request");
            if (action == null) throw new ArgumentNullException("action");

            WriteAll(level, ThrottlingGate.RequestId, request.Id.ToString(CultureInfo.InvariantCulture).PadRight(6), action.PadRight(15), message);
        }

        [SuppressMessage("Microsoft.Reliability", "CA2000:Dispose objects before losing scope")]
        protected ThrottlingGate(int maxSemaphoreCount, IThrottlingGate nextGate, String name, IThrottlingGate oldGate, TraceClientBase.WriteAllDelegate writeAllDelegate, ThreadPool.IWorkDispatcher workDispatcher)
        {
            this.writeAllDelegate = writeAllDelegate;
            this.workDispatcher = workDispatcher;
            Name = name;
            TakeoverGate = null;
            MaxSemaphoreCount = maxSemaphoreCount;

            if (maxSemaphoreCount > 0) semaphore = new SemaphoreSlim(maxSemaphoreCount, maxSemaphoreCount);

            if (oldGate != null)
            {
                // Takeover swaps out the old gate's queue and points the old gate at this one, so
                // the old gate's waiting requests continue here.
                RequestQueue = new ConcurrentQueue<IRequest>(oldGate.Takeover(this)); //TAKEOVER!
                RequestStatistics = oldGate.RequestStatistics;

                int takeoverUsage = oldGate.SemaphoreUsage;

                // Requests still holding slots in the old gate will release them here, so the new
                // semaphore starts with those slots taken. A maximum of 10 and old usage of 4 give
                // 6 free slots; usage above the maximum starts it at 0 free.
                if (takeoverUsage > 0 && maxSemaphoreCount > 0)
                {
                    //Change Semaphore
                    var oldSemaphore = Interlocked.Exchange(ref semaphore, new SemaphoreSlim(Math.Max(0, maxSemaphoreCount - takeoverUsage), maxSemaphoreCount));
                    if (oldSemaphore != null) oldSemaphore.Dispose();
                }

                WriteAll(Level.TRACE_3, "TakeOver RequestCount:", RequestQueue.Count, ", Semaphore Usage:", takeoverUsage);
            }
            else
            {
                RequestStatistics = new RequestExecutionStatistics();
                RequestQueue = new ConcurrentQueue<IRequest>();
            }

            NextGate = nextGate;
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        protected virtual void Dispose(Boolean disposing)
        {
            if (disposing)
            {
                // While requests are waiting, only the flag is set; ProcessQueue calls Dispose
                // again after each drain, and the semaphore is disposed once the queue is empty.
                this.disposed = true;

                if (RequestQueue.Count == 0)
                {
                    SemaphoreSlim oldSemaphore = this.semaphore;

                    if (oldSemaphore != null)
                    {
                        this.semaphore = null;
                        oldSemaphore.Dispose();
                    }
                }
            }
        }

        private void ThrottledRequest(IRequest request, Exception exception)
        {
            TraceRequest(Level.TRACE_1, request, "TROTTELED", exception.Message);

            // Slots the request already took in earlier gates are given back before its callback
            // receives the exception.
            ReleaseStackedGates(request);

            request.InvokeCallback(exception);
        }

        /// <summary>
        /// Returns true it was executed.
        /// </summary>
        public bool Enqueue(IRequest request)
        {
            // When requests are already waiting, a new one goes straight to the queue so it cannot
            // overtake them.
            if (RequestQueue.Count > 0) return CheckAndQueue(request);

            if (CheckAndExecute(request)) return true;
            else return CheckAndQueue(request);
        }

        private bool CheckAndQueue(IRequest request)
        {
            if (RequestQueue.Count > MAX_QUEUE_SIZE)
            {
                MaxQueueSizeReachedException maxQueue = new MaxQueueSizeReachedException(this.Name, MAX_QUEUE_SIZE);
                ThrottledRequest(request, maxQueue);

                return false;
            }

            // Example: 50 queued at 25 requests per second predicts 2000, so a request with
            // timeout 1500 gets ServerBusyException and one with timeout 2500 is queued.
            Double expectedWaitingTime = this.ExpectedWaitingTime;
            int requestTimeout = request.RequestTimeout;

            if (expectedWaitingTime >= requestTimeout)
            {
                ServerBusyException sbe = new ServerBusyException(this.Name, requestTimeout, expectedWaitingTime, RequestQueue.Count, RequestsPerSecond);
                ThrottledRequest(request, sbe);

                return false;
            }
            else
            {
                Queue(request);
                // A slot freed after the failed check is picked up by draining once more.
                ProcessQueue();
                // Returns false even when ProcessQueue started the request right away.
                return false;
            }
        }

        private void ProcessQueue()
        {
            lock (RequestQueue)
            {
                IRequest request;

                // The head request is peeked and dequeued only after it got a slot, and the loop
                // stops at the first request that cannot run, which keeps arrival order.
                while (RequestQueue.TryPeek(out request))
                {
                    if (CheckAndExecute(request)) RequestQueue.TryDequeue(out request);
                    else break;
                }
            }

            if (disposed) Dispose(true);
        }

        /// <summary>
        /// Gets the requests in queue
        /// </summary>
        public IEnumerable<IRequest> Takeover(IThrottlingGate throttlingGate)
        {
            ConcurrentQueue<IRequest> oldQueue = Interlocked.Exchange(ref _requestQueue, new ConcurrentQueue<IRequest>());
            this.TakeoverGate = throttlingGate;

            return oldQueue.ToArray();
        }

        private void Queue(IRequest request)
        {
            TraceRequest(Level.TRACE_3, request, "QUEUE", String.Empty);
            RequestQueue.Enqueue(request);
        }

        /// <summary>
        /// Returns true it was executed.
        /// </summary>
        private bool CheckAndExecute(IRequest request)
        {
            if (CheckWait())
            {
                TraceRequest(Level.TRACE_3, request, "EXEC", String.Empty);

                // The slot taken by CheckWait stays held until the request's stacked gates are
                // released.
                workDispatcher.Execute(() =>
                    {
                        Execute(request);
                    }
                );

                return true;
            }
            else
            {
                return false;
            }
        }

        private bool CheckWait()
        {
            // Wait(0) takes a free slot and returns at once; it never blocks.
            return semaphore == null || semaphore.Wait(0);
        }

        protected bool IsGateOpen()
        {
            return semaphore == null || semaphore.CurrentCount > 0;
        }

        protected void Execute(IRequest request)
        {
            if (request == null) throw new ArgumentNullException("request");

            // Pushing before moving on builds the stack that ReleaseStackedGates later unwinds,
            // including this gate.
            request.PushGate(this);

            if (NextGate == null)
            {
                request.Execute();
                ReleaseStackedGates(request);
            }
            else
            {
                // This gate's slot stays taken while the request waits or runs in later gates.
                NextGate.Enqueue(request);
            }
        }

        private static void ReleaseStackedGates(IRequest request)
        {
            IThrottlingGate gateToRelease = null;

            // Loops until PopGate returns null, releasing each gate it returns.
            while ((gateToRelease = request.PopGate()) != null)
            {
                gateToRelease.ReleaseSemaphore(request);
            }
        }

        protected void SaveExecutionTime(IRequest request)
        {
            this.RequestStatistics.SaveExecutionTime(request);
        }

        /// <summary>
        /// In Miliseconds
        /// </summary>
        protected double AverageExecutionTime
        {
            get { return RequestStatistics.AverageExecutionTime; }
        }

        public virtual void ReleaseSemaphore(IRequest request)
        {
            // After a takeover, this request's slot is counted in the replacement gate's
            // semaphore, so the release and its timing statistics go there.
            if (TakeoverGate != null)
            {
                TraceRequest(Level.TRACE_3, request, "HANDOVER", String.Empty);

                TakeoverGate.ReleaseSemaphore(request);
            }
            else
            {
                TraceRequest(Level.TRACE_3, request, "RELEASE", String.Empty);

                SaveExecutionTime(request);
                ReleaseSemaphore(1);
            }
        }

        protected void ReleaseSemaphore(int count)
        {
            if (semaphore != null)
            {
                if (count > 0)
                {
                    try
                    {
                        // Releasing past the maximum throws SemaphoreFullException, which is
                        // logged and ignored; the queue is still drained afterwards.
                        semaphore.Release(count);
                    }
                    catch (SemaphoreFullException)
                    {
                        WriteAll(Level.TRACE_1, "ReleaseSemaphore Ex: SemaphoreFullException");
                    }
                }

                // Each release drains the queue, even with a count of zero, so waiting requests
                // can take freed slots.
                this.ProcessQueue();
            }
        }

        /// <summary>
        /// Gets a prediction of request waiting time in queue
        /// </summary>
        /// <returns>In milisecconds</returns>
        public virtual Double ExpectedWaitingTime
        {
            get
            {
                Double requestsPerSecond = this.RequestsPerSecond;
                int queueCount = this.RequestQueue.Count;

                // Queue count divided by requests per second, times 1000. With a rate of zero, a
                // non-empty queue gives infinity, so the request is rejected.
                var result =  (Double)queueCount / requestsPerSecond * 1000; 

                WriteAll(Level.TRACE_3, "ExpectedWaitingTime Result: ", result, " Count: ", queueCount, " RequestsPerSecond: ", requestsPerSecond);

                // The prediction is the largest value along the chain of next gates, since a
                // request must pass every one of them.
                if (this.NextGate != null) result = Math.Max(result, this.NextGate.ExpectedWaitingTime);

                return result;
            }
        }
    }
}
