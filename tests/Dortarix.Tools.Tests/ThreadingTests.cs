/*
 * Tests GenericActionThreadPool, AsyncHelper.FireAndForget, TaskExtension.RunScheduled and
 * TimedLock. Work on other threads reports back through events that are waited on with timeouts,
 * so a hang fails a test instead of blocking it forever.
 */
using System;
using System.Collections.Concurrent;
using System.Threading;
using System.Threading.Tasks;
using Dortarix.Tools.ExtensionMethods;
using Dortarix.Tools.Remoting;
using Dortarix.Tools.SystemThreadPool;
using Xunit;

namespace Dortarix.Tools.Tests
{
    public class ThreadingTests
    {
        [Fact]
        public void PoolRunsEveryQueuedItem()
        {
            var done = new ConcurrentBag<int>();
            // The countdown reaches zero only after all 50 items have signalled.
            using (var all = new CountdownEvent(50))
            {
                var pool = new GenericActionThreadPool("test", null, 2, 1000, 1, 8, 1000, 2);
                for (int i = 0; i < 50; i++)
                {
                    // A for-loop variable is shared by all iterations, so each closure gets its
                    // own copy to add the right number.
                    int n = i;
                    pool.EnqueueElement(() => { done.Add(n); all.Signal(); });
                }
                Assert.True(all.Wait(TimeSpan.FromSeconds(10)));
                pool.Dispose();
            }
            // The bag is counted after the pool is disposed, once all work has finished.
            Assert.Equal(50, done.Count);
        }

        [Fact]
        public void PoolKeepsRunningAfterAnItemThrows()
        {
            using (var ran = new ManualResetEventSlim())
            {
                var pool = new GenericActionThreadPool("throwing", null, 1, 1000, 1, 1, 1000, 1);
                // The first item throws; the pool must still run the second one, so an item's
                // exception must not stop its worker.
                pool.EnqueueElement(() => { throw new InvalidOperationException("bad item"); });
                pool.EnqueueElement(() => ran.Set());
                Assert.True(ran.Wait(TimeSpan.FromSeconds(10)));
                pool.Dispose();
            }
        }

        /// <summary>
        /// A named delegate type is passed as a plain delegate, with its argument given separately.
        /// </summary>
        private delegate void Store(string value);

        [Fact]
        public void FireAndForgetRunsTheDelegateWithItsArguments()
        {
            string got = null;
            using (var ran = new ManualResetEventSlim())
            {
                AsyncHelper.FireAndForget(new Store(v => { got = v; ran.Set(); }), "hello");
                Assert.True(ran.Wait(TimeSpan.FromSeconds(5)));
            }
            Assert.Equal("hello", got);
        }

        [Fact]
        public async Task RunScheduledRepeatsUntilCancelledAndRunsOnceWithMinusOne()
        {
            int count = 0;
            var cts = new CancellationTokenSource();
            // The third run cancels the token; the awaited task then ends and count stays exactly
            // 3, so no run happens after cancellation.
            await TaskExtension.RunScheduled(_ => { if (Interlocked.Increment(ref count) == 3) cts.Cancel(); }, TimeSpan.FromMilliseconds(10), cts.Token);
            Assert.Equal(3, count);

            int once = 0;
            // Passing MinusOne as the period runs the action once.
            await TaskExtension.RunScheduled(_ => once++, TimeSpan.Zero, TaskExtension.MinusOne, CancellationToken.None);
            Assert.Equal(1, once);
            // A negative interval of -2 seconds is refused with ArgumentOutOfRangeException.
            await Assert.ThrowsAsync<ArgumentOutOfRangeException>(() => TaskExtension.RunScheduled(_ => { }, TimeSpan.FromSeconds(-2), CancellationToken.None));
        }

        [Fact]
        public void TimedLockThrowsWhenTheLockIsHeldElsewhere()
        {
            object target = new object();
            using (var held = new ManualResetEventSlim())
            using (var release = new ManualResetEventSlim())
            {
                // The holder thread takes the lock and keeps it until release is set.
                var holder = new Thread(() => { using (TimedLock.Lock(target)) { held.Set(); release.Wait(); } });
                holder.Start();
                // The timed attempt must begin only once the lock is actually held.
                held.Wait();
                // The 50 ms limit runs out while the other thread still holds the lock.
                Assert.Throws<LockTimeoutException>(() => TimedLock.Lock(target, TimeSpan.FromMilliseconds(50)));
                release.Set();
                holder.Join();
            }
            // Once the holder has exited, the same 50 ms attempt succeeds, and disposing the
            // result frees the lock.
            using (TimedLock.Lock(target, TimeSpan.FromMilliseconds(50)))
            {
            }
        }
    }
}
