/*
 * Exercises three caching helpers: a keyed cache filled by a loader delegate, a dictionary that
 * evicts entries not read within a timeout, and a lazy value that does not remember a failed
 * factory. Each test drives its object with counting or throwing delegates and checks both the
 * returned values and how often those delegates ran.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Threading;
using Xunit;

namespace Dortarix.Tools.Tests
{
    public class CacheTests
    {
        [Fact]
        public void QuareVexCacheLoadsOnceAndReloadsOnUpdate()
        {
            // loads counts loader calls and is built into each value, so a value ending in "-1"
            // came from the first load and a second Get returning it again proves the result was
            // cached.
            int loads = 0;
            var cache = new QuareVexCache<int, string>(k => { loads++; return "v" + k + "-" + loads; },
                () => new[] { new KeyValuePair<int, string>(9, "nine") });
            Assert.Equal("v1-1", cache.Get(1));
            Assert.Equal("v1-1", cache.Get(1));
            // Update calls the loader again, so loads becomes 2, the value becomes "v1-2", and
            // that value replaces the cached one for later reads.
            Assert.Equal("v1-2", cache.Update(1));
            Assert.Equal(new[] { "nine", "v1-2" }, cache.GetAll().OrderBy(x => x));
            // Remove hands back the value it dropped.
            Assert.Equal("v1-2", cache.Remove(1));
            // When the loader throws, Get returns null instead of passing the exception on, and a
            // null second delegate is accepted.
            Assert.Null(new QuareVexCache<int, string>(k => throw new InvalidOperationException(), null).Get(3));
        }

        [Fact]
        public void DictionaryWithEvictionDropsEntriesNotReadWithinTheTimeout()
        {
            // A timeout of 14 is rejected with ArgumentException while 15 is accepted on the next
            // line.
            Assert.Throws<ArgumentException>(() => new DictionaryWithEviction<string, int>(14));
            using (var dictionary = new DictionaryWithEviction<string, int>(15))
            {
                // Reflection lowers the private _evictionTimeout to 100 so the sleep below
                // outlasts it.
                typeof(DictionaryWithEviction<string, int>).GetField("_evictionTimeout", BindingFlags.NonPublic | BindingFlags.Instance).SetValue(dictionary, 100);
                dictionary["old"] = 1;
                dictionary["used"] = 2;
                Thread.Sleep(200);
                // Reading "used" after the sleep renews its last-read time, so the eviction pass
                // keeps it while "old", untouched since it was set, is dropped.
                Assert.Equal(2, dictionary["used"]);
                // Invoking the private Eviction method directly makes the result independent of
                // when an eviction pass would otherwise run.
                typeof(DictionaryWithEviction<string, int>).GetMethod("Eviction", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(dictionary, null);
                int value;
                Assert.False(dictionary.TryGetValue("old", out value));
                Assert.True(dictionary.TryGetValue("used", out value));
                dictionary["used"] = 5;
                Assert.Equal(5, dictionary["used"]);
            }
        }

        [Fact]
        public void LazyWithoutExceptionCachingRetriesAfterAFailure()
        {
            int calls = 0;
            // The factory throws only on its first call.
            var lazy = new LazyWithoutExceptionCaching<string>(() => { if (++calls == 1) throw new InvalidOperationException(); return "ready"; });
            Assert.Throws<InvalidOperationException>(() => lazy.Value);
            // The earlier failure was not stored, so this access runs the factory again and
            // succeeds; the next access reuses the value, which leaves calls at 2.
            Assert.Equal("ready", lazy.Value);
            Assert.Equal("ready", lazy.Value);
            Assert.Equal(2, calls);
        }
    }
}
