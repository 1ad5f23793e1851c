using System;

namespace Dortarix.QuareVex.General.Statistics.Serialization
{
    /// <summary>Query Agents Signed In</summary>
    [Serializable]
    [Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
    public class QueryAgentsSignedIn : StatisticsQuery
    {
        /// <summary>Query Agents Signed In</summary>
        /// <param name="serviceID">Query ID for the service to query service ready agents</param>        
        public QueryAgentsSignedIn(int serviceID)
            : base((int)StatisticsQueryVariable.QueryAgentsSignedIn)
        {
            // The type is named for signed-in agents although the file is named for ready agents;
            // the variable that is sent is QueryAgentsSignedIn.
            CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryParameter.ServiceID, serviceID));
        }
    }
}
