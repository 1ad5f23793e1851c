/*
 * Keeps statistics query criteria in a List in insertion order, with index access and a Clone that
 * copies each criterion through its own Clone.
 */
using System;
using System.Collections.Generic;

namespace Dortarix.QuareVex.General.Statistics.Serialization
{
    /// <summary>The criteria of a statistics query, in the order they were added.</summary>
    [Serializable]
    [Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
    public class StatisticsQueryCriteriaList : IStatisticsQueryCriteriaList
    {
        private readonly List<IStatisticsQueryCriteria> criteria = new List<IStatisticsQueryCriteria>();

        public int Count
        {
            get { return criteria.Count; }
        }

        public IStatisticsQueryCriteria this[int index]
        {
            // An index outside the list throws ArgumentOutOfRangeException from the List.
            get { return criteria[index]; }
            // Replaces the item in place, so the count does not change.
            set { criteria[index] = value; }
        }

        public void Add(IStatisticsQueryCriteria item)
        {
            criteria.Add(item);
        }

        /// <summary>A copy holding copies of the criteria.</summary>
        public object Clone()
        {
            var copy = new StatisticsQueryCriteriaList();
            foreach (IStatisticsQueryCriteria item in criteria)
            {
                // A null item would throw NullReferenceException here. The copy holds whatever
                // each item's Clone returns.
                copy.Add((IStatisticsQueryCriteria)item.Clone());
            }
            return copy;
        }
    }
}
