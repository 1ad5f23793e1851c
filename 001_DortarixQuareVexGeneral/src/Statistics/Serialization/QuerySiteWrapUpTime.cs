using System;

namespace Dortarix.QuareVex.General.Statistics.Serialization
{
    /// <summary>Query Site Wrap Up Time</summary>
    [Serializable]
    [Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
    public class QuerySiteWrapUpTime : StatisticsQuery
    {
        /// <summary>Query Site Average Wrap Up Time</summary>
        /// <param name="siteID">Query ID for the site to query Wrap Up Time</param>        
        public QuerySiteWrapUpTime(int siteID)
            : base((int)StatisticsQueryVariable.QuerySiteWrapUpTime)
        {
            // The site is the only criterion here, so no time window or formula is sent and the
            // service falls back to its own defaults for both.
            CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryParameter.SiteID, siteID));
        }

        /// <summary>Query Site Average Wrap Up Time</summary>
        /// <param name="siteID">Query ID for the site to query Wrap Up Time</param>   
        /// <param name="timeWindow">Query time window flags</param>
        public QuerySiteWrapUpTime(int siteID, QueryTimeWindow timeWindow)
            : base((int)StatisticsQueryVariable.QuerySiteWrapUpTime)
        {
            // The site criterion is always added first, and the optional criteria follow in
            // parameter order.
            CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryParameter.SiteID, siteID));
            // The cast to object selects the object overload, so the window is kept in ObjValue as
            // the enum itself rather than reduced to an int in Value.
            CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryParameter.QueryTimeWindow, (object)timeWindow));
        }

        /// <summary>Query Site Average Wrap Up Time</summary>
        /// <param name="siteID">Query ID for the site to query Wrap Up Time</param>   
        /// <param name="serviceTimeFormula">Formula used to calculate the service time</param>
        public QuerySiteWrapUpTime(int siteID, ServiceTimeFormula serviceTimeFormula)
            : base((int)StatisticsQueryVariable.QuerySiteWrapUpTime)
        {
            CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryParameter.SiteID, siteID));
            // The formula is cast to int and so lands in Value, unlike the time window, which goes
            // through ObjValue.
            CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryParameter.ServiceTimeFormula, (int)serviceTimeFormula));
        }

        /// <summary>Query Site Average Wrap Up Time</summary>
        /// <param name="siteID">Query ID for the site to query Wrap Up Time</param>   
        /// <param name="timeWindow">Query time window flags</param>
        /// <param name="serviceTimeFormula">Formula used to calculate the service time</param>
        public QuerySiteWrapUpTime(int siteID, QueryTimeWindow timeWindow, ServiceTimeFormula serviceTimeFormula)
            : base((int)StatisticsQueryVariable.QuerySiteWrapUpTime)
        {
            CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryParameter.SiteID, siteID));
            // The window and the formula are held in different fields of their criteria, ObjValue
            // and Value, so a reader of the list has to check both.
            CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryParameter.QueryTimeWindow, (object)timeWindow));
            CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryParameter.ServiceTimeFormula, (int)serviceTimeFormula));
        }

        /// <summary>Query Site Average Wrap Up Time</summary> 
        /// <param name="siteID">Query ID for the site to query Wrap Up Time</param>
        /// <param name="serviceID">Query ID for the service to query Wrap Up Time</param>
        /// <param name="timeWindow">Query time window flags</param>
        public QuerySiteWrapUpTime(int siteID, int serviceID, QueryTimeWindow timeWindow)
            : base((int)StatisticsQueryVariable.QuerySiteWrapUpTime)
        {
            // Two int parameters make this overload easy to mix up with a plain site and service
            // pair; the trailing time window is what tells them apart.
            CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryParameter.SiteID, siteID));
            CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryParameter.ServiceID, serviceID));
            CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryParameter.QueryTimeWindow, (object)timeWindow));
        }

        /// <summary>Query cumulative Site Average Wrap Up Time</summary>
        /// <param name="siteID">Query ID for the site to query Average Wrap Up Time</param>
        /// <param name="timeWindow">Query time window flags</param>
        /// <param name="agentID">Query ID for the agent to query Wrap Up Time</param>
        public QuerySiteWrapUpTime(int siteID, QueryTimeWindow timeWindow, int agentID)
            : base((int)StatisticsQueryVariable.QuerySiteWrapUpTime)
        {
            // The agent ID comes after the time window in the parameter list so that this
            // signature stays distinct from the one taking a service ID.
            CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryParameter.SiteID, siteID));
            CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryParameter.QueryTimeWindow, (object)timeWindow));
            CriteriaList.Add(new StatisticsQueryCriteria((int)StatisticsQueryParameter.AgentID, agentID));
        }
    }
}
