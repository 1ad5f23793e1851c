#define CODE_ANALYSIS

using System;
using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis;
using System.Collections;

namespace Dortarix.QuareVex.General.Statistics.Serialization
{
    /// <summary>Statistics query table</summary>
    [Serializable]
    [Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
    public class StatisticsQueryTable : IStatisticsQueryTable
    {
        /// <summary>Interal query table</summary>
        private Dictionary<Object, List<IStatisticsQuery>> queryTable;

        /// <summary>Constructor</summary>
        public StatisticsQueryTable()
        {
            // Each key maps to a list of queries. A null key throws when it is used, as Dictionary
            // requires.
            queryTable = new Dictionary<Object, List<IStatisticsQuery>>();
        }

        /// <summary>Number of elements in the table</summary>
        public int Count
        {
            get { return queryTable.Count; }
        }

        /// <summary>Identifier</summary>
        public object Id
        {
            get;
            set;
        }

        /// <summary>Gets a value indicating whether access to the System.Collections.IDictionary is synchronized (thread safe)</summary>
        [SuppressMessage("Microsoft.Performance", "CA1822:MarkMembersAsStatic", Justification = "The methood is obsolete.")]
        [Obsolete("Not implemented!", true)]
        public bool IsSynchronized
        {
            get { throw new NotSupportedException(); }
        }

        /// <summary>Key of each item stored in query table.</summary>
        public Dictionary<Object, List<IStatisticsQuery>>.KeyCollection Keys
        {
            get { return queryTable.Keys; }
        }

        /// <summary>Values of each item stored in query table.</summary>
        public Dictionary<Object, List<IStatisticsQuery>>.ValueCollection Values
        {
            get { return queryTable.Values; }
        }

        /// <summary>Get/set the list of queries associated with a given key in query table</summary>
        /// <param name="key">Key</param>
        /// <returns>List of queries associated with the key</returns>
        public List<IStatisticsQuery> this[object key]
        {
            get
            {
                // Reading a key that is missing throws KeyNotFoundException. Call Contains first.
                return queryTable[key];
            }
            set
            {
                // Setting through the indexer replaces an existing entry, whereas Add throws on a
                // duplicate key.
                queryTable[key] = value;
            }
        }
        
        /// <summary>Returns a synchronized (thread safe) wrapper for the System.Collections.Hashtable</summary>
        /// <param name="table">The Hashtable to synchronize</param>
        /// <returns>A thread safe System.Collections.Hashtable</returns>
        [SuppressMessage("Microsoft.Usage", "CA1801:ReviewUnusedParameters", MessageId = "table", Justification = "This is obsolete.")]
        [SuppressMessage("Microsoft.Performance", "CA1822:MarkMembersAsStatic", Justification = "This is obsolete.")]
        [Obsolete("Not implemented!", true)]
        public Hashtable Synchronized(Hashtable table)
        {
            // This method always throws NotSupportedException and is obsolete as an error.
            throw new NotSupportedException();
        }

        /// <summary>Add a pair key/value to the table</summary>
        /// <param name="key">Key</param>
        /// <param name="value">List of queries</param>
        public void Add(object key, List<IStatisticsQuery> value)
        {
            // Adding a key that is already present throws ArgumentException.
            queryTable.Add(key, value);
        }
                

        #region ICloneable Members

        /// <summary>Clone this object</summary>
        /// <returns>Object copy</returns>
        public object Clone()
        {
            // The clone is shallow: the dictionary is new, but the query lists and the queries in
            // them are shared with the original, so editing a list shows up in both.
            return new StatisticsQueryTable()
            {
                Id = this.Id,
                queryTable = new Dictionary<object, List<IStatisticsQuery>>(this.queryTable)
            };
        }

        #endregion
        
        /// <summary>Validates if the key is in the list</summary>
        /// <param name="key">Query key</param>
        /// <returns>True if the list contains the key; False if the key does not exists</returns>
        public bool Contains(object key)
        {
            return this.queryTable.ContainsKey(key);
        }

        /// <summary>Validates if the key is in the list</summary>
        /// <param name="key">Query key</param>
        /// <returns>True if the list contains the key; False if the key does not exists</returns>
        public bool ContainsKey(object key)
        {
            // This does the same as Contains and is kept for dictionary-style callers.
            return this.queryTable.ContainsKey(key);
        }

        /// <summary>Validates if the value is in the list</summary>
        /// <param name="value">List of queries</param>
        /// <returns>True if the list contains the value; False if the value does not exists</returns>
        public bool ContainsValue(List<IStatisticsQuery> value)
        {
            // The lists are compared by reference, so a different list holding equal queries does
            // not match.
            return this.queryTable.ContainsValue(value);
        }

        #region IEnumerable<KeyValuePair<object,List<IStatisticsQuery>>> members

        /// <summary>Returns an enumerator that iterates through the table</summary>
        /// <returns>Enumerator object</returns>
        public Dictionary<object, List<IStatisticsQuery>>.Enumerator GetEnumerator()
        {
            // Returning the struct enumerator avoids boxing inside foreach. Changing the table
            // while iterating throws InvalidOperationException.
            return queryTable.GetEnumerator();
        }

        #endregion

        #region IStatisticsQueryTable members

        /// <summary>Deletes the element store with specified key</summary>
        /// <param name="key">Key</param>
        public void Remove(object key)
        {
            // Removing a key that is missing does nothing and does not throw.
            queryTable.Remove(key);
        }
        
        #endregion
    }
}
