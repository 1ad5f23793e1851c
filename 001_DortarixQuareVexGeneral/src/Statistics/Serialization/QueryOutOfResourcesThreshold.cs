using System;
using System.Collections.Generic;

namespace Dortarix.QuareVex.General.Statistics.Serialization
{
    /// <summary>Queue Out Of Resources Threshold</summary>
    [Serializable]
    [Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
    public class QueryOutOfResourcesThreshold : StatisticsQuery
    {
        /// <summary>Query Out Of Resources Threshold</summary>
        /// <param name="serviceID">Query ID for the service to query queue Active Interactions In Progress</param>        
        public QueryOutOfResourcesThreshold(int serviceID)
            : base((int)StatisticsQueryVariable.QueryOutOfResourcesThreshold)
        {
            // Only the service criterion is sent, with no time window, so the threshold refers to
            // that service alone.
            CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryParameter.ServiceID, serviceID));
        }
    }
}
