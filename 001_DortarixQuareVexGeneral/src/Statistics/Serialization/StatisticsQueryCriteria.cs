#define CODE_ANALYSIS

using System;
using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis;

namespace Dortarix.QuareVex.General.Statistics.Serialization
{
    /// <summary>Statistics query criteria</summary>
    [Serializable]
    [Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
    public class StatisticsQueryCriteria : IStatisticsQueryCriteria
    {
        /// <summary>Constructor</summary>
        /// <param name="parameter">Statistics query parameter</param>
        /// <param name="value">Parameter value</param>
        public StatisticsQueryCriteria(int parameter, int value)
        {
            this.Parameter = parameter;
            this.Value = value;
            // Exactly one of Value, CriteriaValueList or ObjValue is set, depending on which
            // constructor ran; the other two keep their defaults.
            this.ValueName = string.Empty;
        }

        /// <summary>Constructor</summary>
        /// <param name="parameter">Statistics query parameter</param>
        /// <param name="value">Value list</param>
        [SuppressMessage("Microsoft.Usage", "CA1801:ReviewUnusedParameters", MessageId = "parameter", Justification = "Obsolete method.")]
        [SuppressMessage("Microsoft.Usage", "CA1801:ReviewUnusedParameters", MessageId = "value", Justification = "Obsolete method.")]
        [Obsolete(
            "Replace StatisticsQueryCriteria(int parameter, IList value) by " +
            "StatisticsQueryCriteria(int parameter, List<int> valueList)",
            true)]
        public StatisticsQueryCriteria(int parameter, System.Collections.IList value)
        {
            // This constructor always throws NotSupportedException and is obsolete as an error, so
            // it cannot be used.
            throw new NotSupportedException();
        }

        /// <summary>Constructor</summary>
        /// <param name="parameter">Statistics query parameter</param>
        /// <param name="valueList">Value list</param>
        public StatisticsQueryCriteria(int parameter, IEnumerable<int> valueList)
        {
            this.Parameter = parameter;
            // The values are copied into a new list, so later changes to the source sequence do
            // not reach the criteria. A null sequence throws ArgumentNullException.
            this.CriteriaValueList = new List<int>(valueList);
            this.ValueName = string.Empty;
        }

        /// <summary>Constructor</summary>
        /// <param name="parameter">Statistics query parameter</param>
        /// <param name="value">Parameter value</param>
        public StatisticsQueryCriteria(int parameter, object value)
        {
            this.Parameter = parameter;
            // A boxed int passed here still lands in ObjValue, not in Value.
            this.ObjValue = value;
            this.ValueName = string.Empty;
        }

        /// <summary>Criteria Values List</summary>
        [SuppressMessage("Microsoft.Usage", "CA2227:CollectionPropertiesShouldBeReadOnly", Justification = "Set can be used by external applications to query statisticsService.")]
        public List<int> CriteriaValueList
        {
            get;
            set;
        }

        /// <summary>Parameter value</summary>
        public object ObjValue
        {
            get;
            set;
        }

        /// <summary>Statistics query parameter</summary>
        public int Parameter
        {
            get;
            set;
        }

        /// <summary>Parameter value</summary>
        public int Value
        {
            get;
            set;
        }

        /// <summary>Value list</summary>
        [Obsolete("Replace ValueList by CriteriaValueList.", true)]
        public System.Collections.IList ValueList
        {
            get { throw new NotSupportedException(); }
            set { throw new NotSupportedException(); }
        }

        /// <summary>Name of the value</summary>
        public string ValueName
        {
            get;
            set;
        }

        #region ICloneable Members

        /// <summary>Clone object (All values are copied but the object references)</summary>
        /// <returns>Query criteria copy</returns>
        public object Clone()
        {
            // Parameter, Value or ObjValue, a copy of CriteriaValueList and ValueName are
            // carried over. The ObjValue reference is shared and not copied.
            StatisticsQueryCriteria copy = 
                this.ObjValue == null ? 
                new StatisticsQueryCriteria(this.Parameter, this.Value) : 
                new StatisticsQueryCriteria(this.Parameter, this.ObjValue);
            copy.CriteriaValueList = this.CriteriaValueList == null ? null : new List<int>(this.CriteriaValueList);
            copy.ValueName = this.ValueName;
            return copy;
        }

        #endregion
    }
}
