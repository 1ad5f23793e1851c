/*
 * Keeps key-value pairs that expire after a set number of minutes without being read or written.
 * Each entry wraps its value in a Data object that records when its Value was last accessed. A
 * timer started by the constructor runs an eviction pass every timeout period and removes entries
 * older than that boundary. Dispose stops the timer before emptying the store.
 */
using System;
using System.Collections.Concurrent;
using System.Linq;
using System.Threading;

namespace Dortarix.Tools
{
    public class DictionaryWithEviction<TKey, TValue> : IDisposable
    {
        private class Data
        {
            public TKey Key;

            private object SynchObject = new object();

            private TValue _value;
            public TValue Value
            {
                get
                {
                    Touch();
                    return _value;
                }
                set
                {
                    Touch();
                    _value = value;
                }
            }

            /// <summary>
            /// Starts at the maximum date until the first Touch. The indexer setter assigns Value
            /// at creation, so entries added there get a real time immediately.
            /// </summary>
            private DateTime _lastAccessed = DateTime.MaxValue;
            public DateTime LastAccessed
            {
                get
                {
                    using (TimedLock.Lock(SynchObject))
                    {
                        return _lastAccessed;
                    }
                }
                private set
                {
                    using (TimedLock.Lock(SynchObject))
                    {
                        _lastAccessed = value;
                    }
                }
            }

            private void Touch()
            {
                LastAccessed = DateTime.UtcNow;
            }
        }

        private ConcurrentDictionary<TKey, Data> _dictionary;

        private Timer _timer;

        private bool _disposed;

        private int _evictionTimeout;

        protected DictionaryWithEviction()
        {
        }

        public DictionaryWithEviction(short evictionTimeout)
        {
            // The timeout is given in minutes, from 15 to 28800. The arithmetic runs in int, so 15
            // becomes 900,000 ms and 28800 becomes 1,728,000,000 ms, which still fits.
            if (evictionTimeout > 28800 || evictionTimeout < 15)
            {
                throw new ArgumentException("Timeout must be greather or equal than 15 and lower or equal than 28800");
            }

            _evictionTimeout = evictionTimeout * 60 * 1000;
           _dictionary = new ConcurrentDictionary<TKey, Data>();
            // The first eviction pass runs after one full timeout and then repeats at the same
            // period.
            _timer = new Timer(EvictionTask, this, _evictionTimeout, _evictionTimeout);
        }
        public void Dispose()
        {
            if (_disposed)
                return;

            // Stopping the timer before disposing it keeps a new callback from starting during
            // teardown.
            _timer.Change(Timeout.Infinite, Timeout.Infinite);
            _timer.Dispose();
            Clear();
            _timer = null;
            _dictionary = null;
            _disposed = true;

            GC.SuppressFinalize(this);
        }

        public int Count { get { return _dictionary.Count; } }

        public bool TryGetValue(TKey key, out TValue value)
        {
            bool status;
            Data data;
            status = _dictionary.TryGetValue(key, out data);
            if (status)
            {
                // Reading Value refreshes the entry's last-access time, so each hit keeps the
                // entry alive.
                value = data.Value;
            }
            else
            {
                value = default(TValue);
            }
            return status;
        }

        public bool Remove(TKey key)
        {
            bool status;
            Data data;
            status = _dictionary.TryRemove(key, out data);
            return status;
        }

        public TValue this[TKey key]
        {
            get
            {
                Data ret = null;
                if (!_dictionary.TryGetValue(key, out ret))
                {
                    throw new ArgumentOutOfRangeException(key + "is not present in the dictionary.");
                }
                return ret.Value;
            }
            set
            {
                // Replaces any existing entry with a new Data, which resets its access time.
                _dictionary[key] = new Data { Key = key, Value = value };
            }
        }

        public void Clear()
        {
            _dictionary.Clear();
        }

        private void Eviction()
        {
            // The scan reads LastAccessed rather than Value, so checking an entry does not refresh
            // it. Matches are copied with ToArray before any removal. With a 15-minute timeout, an
            // entry last touched 16 minutes ago is removed.
            DateTime lastAccessedMomentBoundary = DateTime.UtcNow - TimeSpan.FromMilliseconds(_evictionTimeout);
            var evictionList =
                _dictionary.Where(x => x.Value.LastAccessed < lastAccessedMomentBoundary).ToArray();
            foreach (var keyValuePair in evictionList)
            {
                Data data;

                _dictionary.TryRemove(keyValuePair.Key, out data);
            }
        }


        private void EvictionTask(object state)
        {
            try
            {
                // Any exception from a pass is discarded so that none escapes the timer thread,
                // and the next tick tries again.
                Eviction();
            }
            catch
            {
                return;
            }
        }
    }
}
