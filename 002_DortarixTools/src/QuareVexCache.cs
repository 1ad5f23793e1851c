using System;
using System.Collections.Concurrent;
using System.ComponentModel;
using System.Linq;
using System.Text;
using System.Collections.Generic;

namespace Dortarix.Tools
{
    /// <summary>
    ///  A concurrent dictionary implementation with cache update capability, basically the current use is 
    /// <see cref="Dortarix.OmnichannelDomain.OmniServiceAccess.DortarixAgentDetails"/> and <see cref="Dortarix.OmnichannelDomain.OmniServiceAccess.DortarixContactDetails"/>.
    /// <para>
    /// The motivation is that all high availability solution, specially the primary/backup, need a general cache update capabilitity that is consitent with general system API and
    /// that can be easily adapted to avoid getting a new object from the database (normaly an ADO Dataset), so a general <see cref="ReplicationLib.Config.IObjectFactory"/> 
    /// can be used instead, maintaining the existing logic.
    /// </para>
    /// </summary>
    /// <typeparam name="TKey"></typeparam>
    /// <typeparam name="TValue"></typeparam>
    public class QuareVexCache<TKey, TValue>
    {
        private ConcurrentDictionary<TKey, TValue> cache;
        protected Func<TKey, TValue> funcGet;
        protected Func<IEnumerable<KeyValuePair<TKey, TValue>>> funcGetAll;

        private readonly object objlock = new object();
        private bool outdated;

        /// <summary>
        /// Constructor
        /// </summary>
        protected QuareVexCache()
        {
            cache = new ConcurrentDictionary<TKey, TValue>();
            outdated = true;
        }

        /// <summary>
        /// The same as saying new QuareVexCache() { funcGet = fGet, funcGetAll = fGetAll}
        /// </summary>
        public QuareVexCache(Func<TKey, TValue> funcGet, Func<IEnumerable<KeyValuePair<TKey, TValue>>> funcGetAll) : this()
        {
            this.funcGet = funcGet;
            this.funcGetAll = funcGetAll;
        }

        /// <summary>
        /// Returns the default value if there were something wrong with getting the value
        /// </summary>
        private TValue DefaultIfException(Func <TValue> function)
        {
            try
            {
                return function();
            }
            catch (Exception )
            {
                return default(TValue);
            }
        }

        /// <summary>
        /// <para>
        /// Agent or a contact may not changed in a long long time but for sure his/her property bag changed, calls <see cref="Update"/> to update the 
        /// cache dictionary, if the key doesnt exist it will be added.
        /// </para>
        /// </summary>
        public TValue Get(TKey key)
        {
            return DefaultIfException(() =>
            {
                return cache.GetOrAdd(key, funcGet);
            });
        }

        /// <summary>
        /// Removes the specified object from cache.
        /// </summary>
        /// <returns> The removed value, or the default value if it was not present</returns>
        public TValue Remove(TKey key)
        {
            return DefaultIfException(() =>
                {
                    TValue val;
                    cache.TryRemove(key, out val);

                    return val;
                });
        }

        /// <summary>
        /// Update the cache dictionary just with the specified ID
        /// </summary>
        /// <returns> The value updated</returns>
        public TValue Update(TKey key)
        {
            return DefaultIfException(() =>
            {
                return cache.AddOrUpdate(key, funcGet, (x, y) =>
                    {
                        // a new object is generated, so the garbage collector can remove the cache
                        return funcGet(x);
                    });
            });
        }

        public IEnumerable<TValue> GetAll()
        {
            try
            {
                lock (objlock)
                {
                    // very important, if the cache is not outdated, no update getAll.
                    if (outdated)
                    {
                        var getAll = funcGetAll();
                        foreach (var item in getAll ?? Enumerable.Empty<KeyValuePair<TKey, TValue>>())
                        {
                            cache.GetOrAdd(item.Key, item.Value);
                        }

                        outdated = false;
                    }

                    return cache.Values;
                }
            }
            catch (Exception )
            {
                return null;
            }
        }

        /// <summary>
        /// The same as GetAll() but filtered by the predicate
        /// </summary>
        public IEnumerable<TValue> Get(Func<TValue, bool> predicate)
        {
            return GetAll().Where(predicate);
        }

        /// <summary>
        /// Clears the whole dictionary
        /// </summary>
        public void Clear()
        {
            // accidentaly when the monitor agent starts, sometimes it clears the cache at the same time in which the cache is being added, and after that is
            // a list of keynot found exception... the lock prevents that possibility.
            lock (objlock)
            {
                cache.Clear();
                outdated = true;
            }
        }

        /// <summary>
        /// Clears the cache, the same as on <see cref="Clear()"/>
        /// </summary>
        protected void Clear(object stateInfo)
        {
            Clear();
        }

        /// <summary>
        /// Type info, key value pairs , for debugging purpose
        /// </summary>
        public override string ToString()
        {
            var stringbuilder = new StringBuilder();
            stringbuilder.AppendLine("QuareVexCache");
            stringbuilder.AppendLine("Index type: " + typeof(TKey).Name);
            stringbuilder.AppendLine("Value type: " + typeof(TValue).Name);
            stringbuilder.AppendLine("Count: " + cache.Count);

            foreach (var item in cache.ToArray())
            {
                stringbuilder.AppendLine("----------------------------------");
                stringbuilder.AppendLine("Key: " + item.Key.ToString());

                var props = TypeDescriptor.GetProperties(item.Value);
                foreach (PropertyDescriptor prop in props)
                {
                    stringbuilder.AppendLine(prop.Name + " = " + prop.GetValue(item.Value));
                }

                stringbuilder.AppendLine("----------------------------------");
            }

            return stringbuilder.ToString();
        }
    }
}
