using System;
using System.Collections.Generic;

namespace Dortarix.QuareVex.General.Statistics.Serialization
{
    /// <summary>Query Queue Position</summary>
    [Serializable]
    [Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
    public class QueryQueuePosition : StatisticsQuery
    {
        /// <summary>Query Queue Position</summary>
        /// <param name="serviceID">Query ID for the service to query queue Position</param>
        /// <param name="sessionID">Session ID for the service to query queue position</param>
        public QueryQueuePosition(int serviceID, int sessionID)
            : base((int)StatisticsQueryVariable.QueryQueuePosition)
        {
            // Both criteria are needed: the service picks the queue and the session picks the
            // entry whose position is reported.
            CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryParameter.ServiceID, serviceID));
            CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryParameter.SessionID, sessionID));
        }
    }
}
