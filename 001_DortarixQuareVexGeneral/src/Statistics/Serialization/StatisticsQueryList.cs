using System;
using System.Collections.Generic;

namespace Dortarix.QuareVex.General.Statistics.Serialization
{
    /// <summary>Statistics query list</summary>
    [Serializable]
    [Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
    public class StatisticsQueryList : IStatisticsQueryList
    {
        /// <summary>Internal query list</summary>
        private readonly List<object> list;

        /// <summary>Constructor</summary>
        public StatisticsQueryList()
        {
            // The list holds both single queries and query tables, which is why its element type
            // is object.
            list = new List<object>();
        }

        /// <summary>Constructor</summary>
        /// <param name="capacity">Query list capacity</param>
        public StatisticsQueryList(int capacity)
        {
            list = new List<object>(capacity);
        }

        /// <summary>Number of statistics queries</summary>
        public int Count
        {
            get { return list.Count; }
        }

        /// <summary>Get element</summary>
        /// <param name="index">Index</param>
        /// <returns>Queued statistics query at given location</returns>
        public object this[int index]
        {
            get
            {
                return list[index];
            }
            set
            {
                // The indexer setter accepts any object, which bypasses the typed Add overloads.
                list[index] = value;
            }
        }

        /// <summary>Add a statistics query to the list</summary>
        /// <param name="query">Statistics query</param>
        public void Add(IStatisticsQuery query)
        {
            // No null or duplicate check is made, so the same query can be added more than once.
            list.Add(query);
        }

        /// <summary>Add a statistics query to the list</summary>
        /// <param name="queryTable">Statistics query table</param>
        public void Add(IStatisticsQueryTable queryTable)
        {
            list.Add(queryTable);
        }                
    }
}
