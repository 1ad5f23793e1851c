using System;
using System.Collections.Generic;

namespace Dortarix.QuareVex.General.Statistics.Serialization
{
    /// <summary>Query Agentss Ready Services List</summary>
        [Serializable]
        [Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
    public class QueryAllAgentsReadyServicesList : StatisticsQuery
    {
        /// <summary>Query Call Agents Ready Services List</summary>   
        public QueryAllAgentsReadyServicesList()
            : base((int)StatisticsQueryVariable.QueryAgentsReadyServicesList)
        {
        }
                
        /// <summary>Query Agents Ready Services List</summary>
        /// <param name="serviceID">Query ID for the service to query available agents ready list</param>
        public QueryAllAgentsReadyServicesList(int serviceID)
            : base((int)StatisticsQueryVariable.QueryAgentsReadyServicesList)
        {
            // The class is named QueryAllAgentsReadyServicesList, but the variable sent is
            // QueryAgentsReadyServicesList.
            CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryParameter.ServiceID, serviceID));
        }

        /// <summary>Query Agents Ready Services List</summary>
        /// <param name="serviceID">Query ID for the service to query available agents ready list</param>
        /// <param name="serviceType">Service Type</param>
        public QueryAllAgentsReadyServicesList(int serviceID, ServiceType serviceType)
            : base((int)StatisticsQueryVariable.QueryAgentsReadyServicesList)
        {
            CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryParameter.ServiceID, serviceID));
            // The service type is cast to int and sent under ServiceTypeID.
            CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryParameter.ServiceTypeID, (int)serviceType));
        }
    }
}
