using System;

namespace Dortarix.QuareVex.General.Statistics.Serialization
{
    /// <summary>Query Skills Available</summary>
    [Serializable]
    [Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
    public class QuerySkillsAvailable : StatisticsQuery
    {
        /// <summary>Query Skills Available</summary>
        /// <param name="parameter">Parameter type (Service = 1, Site = 15)</param>
        /// <param name="parameterID">Parameter ID</param>
        public QuerySkillsAvailable(StatisticsQueryParameter parameter, int parameterID)
            : base((int)StatisticsQueryVariable.QuerySkillsAvailable)
        {
            // Whatever parameter kind the caller passes is used directly as the criterion key,
            // with no check that it is one this query accepts.
            CriteriaList.Add(new StatisticsQueryCriteria((int)parameter, parameterID));
        }
    }
}
