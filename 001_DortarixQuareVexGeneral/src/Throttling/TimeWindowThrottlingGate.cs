/*
 * Paces requests by time window: the base gate is built with the per-window maximum as its count.
 * A finished request does not hand its slot back at once; ReleaseSemaphore only counts it, and a
 * timer firing every window passes the whole count to the base gate's ReleaseSemaphore(int) in one
 * batch. A replacement gate takes over the old gate's count and window start, so swapping gates
 * mid-window keeps the same schedule. ExpectedWaitingTime estimates from queue length and the time
 * left in the window.
 */
using Dortarix.QuareVex.General.ThreadPool;
using Dortarix.Tools.Trace;
using System;
using System.Threading;

namespace Dortarix.QuareVex.General.Throttling
{
    public class TimeWindowThrottlingGate : ThrottlingGate
    {
        private Timer clearWindowTimer;

        #region Public Properties

        public int MaxRequestPerTimeWindow { get; private set; }

        public TimeSpan TimeWindow { get; private set; }

        public TimeSpan NextCleanupTime
        {
            get
            {
                return TimeWindow.Subtract(DateTime.Now - LastWindowCleanup);
            }
        }

        private int releaseCount;

        public int ReleaseCount
        {
            get { return releaseCount; }
            private set { releaseCount = value; }
        }

        public DateTime LastWindowCleanup { get; private set; }

        #endregion Public Properties

        #region Constructors

        public TimeWindowThrottlingGate(int maxRequestPerTimeWindow, TimeSpan timeWindow, IThrottlingGate nextGate, string name, IThrottlingGate oldGate, TraceClientBase.WriteAllDelegate writeAllDelegate, IWorkDispatcher workDispatcher)
            : base(maxRequestPerTimeWindow, nextGate, name, oldGate, writeAllDelegate, workDispatcher)
        {
            MaxRequestPerTimeWindow = maxRequestPerTimeWindow;
            TimeWindow = timeWindow;

            TimeWindowThrottlingGate oldTimeWindowGate = oldGate as TimeWindowThrottlingGate;
            if (oldTimeWindowGate != null)
            {
                LastWindowCleanup = oldTimeWindowGate.LastWindowCleanup;

                ReleaseCount = oldTimeWindowGate.ReleaseCount;
            }
            else
            {
                LastWindowCleanup = DateTime.Now;

                ReleaseCount = 0;
            }

            // No timer runs for a max of -1 or a zero window, so releases are then only counted.
            // The first tick falls when the current window ends: a 60-second window cleared 45
            // seconds ago fires after 15 seconds, and an overdue one fires at once.
            if (maxRequestPerTimeWindow != -1 && timeWindow != TimeSpan.Zero)
            {
                TimeSpan dueTime = NextCleanupTime;
                clearWindowTimer = new Timer(ClearWindow, null, dueTime < TimeSpan.Zero ? TimeSpan.Zero : dueTime, timeWindow);
            }
        }

        #endregion Constructors

        #region Overrided Methods

        protected override void Dispose(bool disposing)
        {
            base.Dispose(disposing);

            if (clearWindowTimer != null)
            {
                // The timer is stopped before disposal so no further tick starts; nulling it lets
                // a second Dispose skip it.
                clearWindowTimer.Change(Timeout.Infinite, Timeout.Infinite);
                clearWindowTimer.Dispose();
                clearWindowTimer = null;
            }
        }

        public override void ReleaseSemaphore(IRequest request)
        {
            // Once a takeover gate exists, releases go to it and are no longer counted here.
            if (this.TakeoverGate != null)
            {
                TraceRequest(Level.Info, request, "HANDOVER", String.Empty);
                this.TakeoverGate.ReleaseSemaphore(request);
                return;
            }

            TraceRequest(Level.Info, request, "RELEASE", String.Empty);

            SaveExecutionTime(request);

            Interlocked.Increment(ref releaseCount);
        }

        private void ClearWindow(object state)
        {
            try
            {
                WriteAll(Level.Info, "TimeWindowThrollingGate::ClearWindow ReleaseCount:", ReleaseCount);

                // The atomic swap means a release arriving during this call counts toward the next
                // window instead of being lost.
                int count = Interlocked.Exchange(ref releaseCount, 0);

                ReleaseSemaphore(count);

                LastWindowCleanup = DateTime.Now;
            }
            catch (Exception e)
            {
                // Exceptions are swallowed because an unhandled exception in a timer callback
                // would end the process; even a failing trace write is ignored.
                try
                {
                    WriteAll(Level.Error, "TimeWindowThrollingGate::ClearWindow Ex:", e);
                }
                catch (Exception)
                {
                }
            }
        }

        #endregion Overrided Methods

        #region Properties

        protected override double RequestsPerSecond
        {
            get { return MaxRequestPerTimeWindow / TimeWindow.TotalSeconds; }
        }

        public override double ExpectedWaitingTime
        {
            get
            {
                int requestCount = RequestQueue.Count;

                // Integer division counts the full windows the queue must wait through, and a max
                // of 0 gives none instead of dividing by zero. With 25 queued, a max of 10 and 15
                // seconds left in a 60-second window, a closed gate estimates 15000 + 2 × 60000 =
                // 135000 ms.
                int numberOfTimeWindows = MaxRequestPerTimeWindow != 0 ? requestCount / MaxRequestPerTimeWindow : 0;

                // The window is read only when the gate is closed: a gate with no window limit
                // (TimeSpan.MinValue) is always open.
                double result = IsGateOpen() ? 0 : NextCleanupTime.TotalMilliseconds + (numberOfTimeWindows * TimeWindow.TotalMilliseconds);

                WriteAll(Level.Info, "ExpectedWaitingTime Result: " + result, " Count:", requestCount, " NumberOfTimeWindows: ", numberOfTimeWindows);

                if (NextGate != null)
                {
                    // The slowest gate in the chain decides the wait.
                    result = Math.Max(result, NextGate.ExpectedWaitingTime);
                }

                return result;
            }
        }

        #endregion Properties
    }
}
