/*
 * Base statistics query. It holds a query type, an optional identifier, a list of criteria that
 * subclasses fill in their constructors, and result slots filled after execution. Clone copies a
 * query for reuse, with its own criteria list.
 */
using System;
using System.Collections.Generic;

namespace Dortarix.QuareVex.General.Statistics.Serialization
{
    /// <summary>Statistics query</summary>
    [Serializable]
    [Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
    public class StatisticsQuery : IStatisticsQuery
    {
        /// <summary>Constructor</summary>
        /// <param name="variable">Statistics query variable</param>
        public StatisticsQuery(int variable)
        {         
            // Id stays null with this constructor.
            this.Variable = variable;
            // Subclass constructors rely on this list existing before their own body adds
            // criteria.
            this.CriteriaList = new StatisticsQueryCriteriaList();
            // -1 is the result value until one is stored.
            this.Result = -1;
        }

        /// <summary>Constructor</summary>
        /// <param name="variable">Statistics query variable</param>
        /// <param name="id">Identifier</param>
        public StatisticsQuery(int variable, int id)
        {
            this.Id = id;
            this.Variable = variable;
            this.CriteriaList = new StatisticsQueryCriteriaList();
            this.Result = -1;
        }

        /// <summary>Criteria List</summary>
        public IStatisticsQueryCriteriaList CriteriaList
        {
            get;
            set;
        }

        /// <summary>Identifier</summary>
        public object Id
        {
            get;
            set;
        }

        /// <summary>Object result</summary>
        public object ObjResult
        {
            get;
            set;
        }

        /// <summary>Query exception</summary>
        public StatisticsException QueryException
        {
            get;
            set;
        }

        /// <summary>Result</summary>
        public long Result
        {
            get;
            set;
        }

        /// <summary>Statistics query variable</summary>
        public int Variable
        {
            get;
            set;
        }

        #region ICloneable Members
       
        /// <summary>Clone object (All values are copied but the object references)</summary>
        /// <returns>Query copy</returns>
        public object Clone()
        {
            // Always builds a base StatisticsQuery, even when cloning a subclass. The cast
            // requires CriteriaList.Clone to return a StatisticsQueryCriteriaList, otherwise
            // InvalidCastException is thrown.
            return new StatisticsQuery(this.Variable)
            {
                Id = this.Id,                
                CriteriaList = (StatisticsQueryCriteriaList)this.CriteriaList.Clone(),
                ObjResult = this.ObjResult,
                Result = this.Result,
                QueryException = this.QueryException
            };
        }

        #endregion
    }
}
