/*
 * Drives throttling gates that GateFactory builds from a system policy for agent requests. Each
 * GenericRequest runs Work.Run on a Work instance, and its callback stores the error or the result
 * in results, keyed by n. Work blocks until its Open event is set, so each test controls when
 * concurrency slots free up. Every call to Gates reads the Dispatcher property, which initializes
 * the WorkDispatcher first.
 */
using System;
using System.Collections.Concurrent;
using System.Threading;
using Dortarix.QuareVex.General.ThreadPool;
using Dortarix.QuareVex.General.Throttling;
using Xunit;

namespace Dortarix.QuareVex.General.Tests
{
    /// <summary>Work that a request runs: it waits for its gate to open.</summary>
    public class Work
    {
        public readonly ManualResetEventSlim Open = new ManualResetEventSlim();
        /// <summary>
        /// Incremented with Interlocked as each execution starts, so tests can count how many run
        /// at once.
        /// </summary>
        public int Running;

        public int Run(int n)
        {
            Interlocked.Increment(ref Running);
            // The wait is bounded at 10 seconds so a gate that is never opened cannot hang the
            // test.
            Open.Wait(TimeSpan.FromSeconds(10));
            return n;
        }
    }

    public class ThrottlingTests
    {
        /// <summary>
        /// xUnit creates a new class instance for each fact, so every fact starts with empty
        /// results.
        /// </summary>
        private readonly ConcurrentDictionary<int, object> results = new ConcurrentDictionary<int, object>();

        private static IWorkDispatcher Dispatcher
        {
            get
            {
                WorkDispatcher.InitWorkDispatcher(16, 8, 2000, 500, 8);
                return WorkDispatcher.Dispatcher;
            }
        }

        /// <summary>A system gate set as ThrottlingManager builds it, for agent requests.</summary>
        private static GateSet Gates(ThrottlingConfiguration configuration)
        {
            var policy = new ThrottlingPolicy { Id = 1, Name = "test", PolicyType = ThrottlingPolicyType.SystemPolicy };
            policy.ConfigurationList[RequestType.Agent] = configuration;
            return GateFactory.CreateGateSet(policy, null, "SYSTEM", null, null, Dispatcher);
        }

        private bool Enqueue(GateSet gates, Work work, int n, int timeout = 60000, string method = "Run")
        {
            // The callback records the error when there is one, otherwise the result; a refused
            // request therefore shows its exception under its own n.
            var request = new GenericRequest("instance", RequestType.Agent, 1, "user", typeof(Work).AssemblyQualifiedName, method, work, new object[] { n },
                (r, result, error) => results[n] = (object)error ?? result, timeout);
            // Only the agent front gate is used; the return value is whether it accepted the
            // request.
            return gates.GetFrontGate(RequestType.Agent).Enqueue(request);
        }

        [Fact]
        public void AConcurrencyLimitHoldsRequestsUntilASlotFreesAndRefusesThoseThatWouldWaitTooLong()
        {
            var work = new Work();
            var gates = Gates(new ThrottlingConfiguration(2));
            Assert.True(Enqueue(gates, work, 1));
            Assert.True(Enqueue(gates, work, 2));
            // The third request reports false yet is not lost: once the slots free, results[3]
            // becomes 3.
            Assert.False(Enqueue(gates, work, 3));
            Assert.True(Isolated.Eventually(() => work.Running == 2));
            Thread.Sleep(100);
            // After 100 ms still only two are running, which shows the limit of 2 holds.
            Assert.Equal(2, work.Running);
            work.Open.Set();
            Assert.True(Isolated.Eventually(() => results.Count == 3));
            Assert.Equal(3, results[3]);

            // once executions take time, a request whose timeout is shorter than the expected wait is refused
            var slow = new Work();
            // Requests 4 and 5 take both slots and 6 waits, so a queue with slow executions now
            // exists.
            Enqueue(gates, slow, 4);
            Enqueue(gates, slow, 5);
            Enqueue(gates, slow, 6);
            // With timeout 0, request 7 is refused, and its callback has already stored
            // ServerBusyException before Enqueue returns.
            Assert.False(Enqueue(gates, slow, 7, timeout: 0));
            Assert.IsType<ServerBusyException>(results[7]);
            slow.Open.Set();
            // Seven results means requests 1 to 7 all ended, including the refused one.
            Assert.True(Isolated.Eventually(() => results.Count == 7));
        }

        [Fact]
        public void ATimeWindowLetsItsCountThroughAndRefillsWhenTheWindowEnds()
        {
            var work = new Work();
            work.Open.Set();
            // At most 2 requests may pass in each 1500 ms window.
            var gates = Gates(new ThrottlingConfiguration(2, TimeSpan.FromMilliseconds(1500)));
            var start = DateTime.Now;
            for (int n = 1; n <= 3; n++)
            {
                Enqueue(gates, work, n);
            }
            // two pass at once, whichever reach the window gate first; the third waits for the window to end
            Assert.True(Isolated.Eventually(() => results.Count == 2));
            // 300 ms later the third request is still held by the window.
            Thread.Sleep(300);
            Assert.Equal(2, results.Count);
            Assert.True(Isolated.Eventually(() => results.Count == 3));
            // The check uses 1200 ms, a margin below the 1500 ms window, to allow for timing
            // slack.
            Assert.True(DateTime.Now - start > TimeSpan.FromMilliseconds(1200));
        }

        [Fact]
        public void ARequestForAMissingMethodGetsTheErrorInItsCallback()
        {
            // The missing method produces MissingMethodException in the callback rather than an
            // exception from Enqueue.
            Enqueue(Gates(new ThrottlingConfiguration(1)), new Work(), 1, method: "Missing");
            Assert.True(Isolated.Eventually(() => results.Count == 1));
            Assert.IsType<MissingMethodException>(results[1]);
        }

        [Fact]
        public void AFullQueueRefusesTheNextRequest()
        {
            var work = new Work();
            var gates = Gates(new ThrottlingConfiguration(1));
            // Request 0 takes the single slot and stays blocked, so every later request must
            // queue.
            Enqueue(gates, work, 0);
            Assert.True(Isolated.Eventually(() => work.Running == 1));
            for (int n = 1; n <= 1001; n++)
            {
                Enqueue(gates, work, n);
            }
            // With requests 1 to 1001 waiting, request 1002 is the first the queue refuses, with
            // MaxQueueSizeReachedException.
            Assert.False(Enqueue(gates, work, 1002));
            Assert.IsType<MaxQueueSizeReachedException>(results[1002]);
            work.Open.Set();
            // 1003 results covers requests 0 to 1002, the refused one included.
            Assert.True(Isolated.Eventually(() => results.Count == 1003));
        }
    }
}
