// The stand-in's OneSocket handler: the Stateless interfaces that the proxies reach, with real
// state kept in memory (service properties from standin.json, data bags, supervisor readiness).
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using Dortarix.QuareVex.General;
using Dortarix.QuareVex.General.Remoting;
using Dortarix.QuareVex.General.Stateless;
using Dortarix.QuareVex.General.Statistics;
using Dortarix.QuareVex.General.Statistics.DataProvider;

namespace BackEndStandIn
{
    public class StatelessHandler : IServiceDataStateless, IDataBagStateless, ISupervisorStateless, IStatisticsService
    {
        private readonly Settings settings;
        private readonly ConcurrentDictionary<int, ConcurrentDictionary<object, object>> dataBags = new ConcurrentDictionary<int, ConcurrentDictionary<object, object>>();
        private readonly ConcurrentDictionary<int, SupervisorReadiness> supervisors = new ConcurrentDictionary<int, SupervisorReadiness>();

        public StatelessHandler(Settings settings)
        {
            this.settings = settings;
            foreach (int id in settings.Supervisors)
            {
                supervisors[id] = SupervisorReadiness.NotReadyForHelp;
            }
        }

        #region IServiceDataStateless

        public object GetProperty(int serviceID, string propertyName)
        {
            Dictionary<string, object> service;
            object value;
            if (!settings.Services.TryGetValue(serviceID, out service) || !service.TryGetValue(propertyName, out value))
            {
                throw new ArgumentException("Service " + serviceID + " has no property " + propertyName);
            }
            // JSON numbers are read as Int64; the proxies cast to int.
            return value is long ? (object)Convert.ToInt32(value) : value;
        }

        #endregion

        #region IDataBagStateless

        public void AddData(int id, object key, object _value)
        {
            dataBags.GetOrAdd(id, _ => new ConcurrentDictionary<object, object>())[key] = _value;
        }

        public object GetData(int id, object key)
        {
            ConcurrentDictionary<object, object> bag;
            object value;
            return dataBags.TryGetValue(id, out bag) && bag.TryGetValue(key, out value) ? value : null;
        }

        public void RemoveData(int id, object key)
        {
            ConcurrentDictionary<object, object> bag;
            object value;
            if (dataBags.TryGetValue(id, out bag))
            {
                bag.TryRemove(key, out value);
            }
        }

        #endregion

        #region ISupervisorStateless

        public void SetReadyForHelp(int supervisorID, RemoteCallBackHandler cb, object state)
        {
            SetReadiness(supervisorID, SupervisorReadiness.ReadyForHelp, cb, state);
        }

        public void SetNotReadyForHelp(int supervisorID, RemoteCallBackHandler cb, object state)
        {
            SetReadiness(supervisorID, SupervisorReadiness.NotReadyForHelp, cb, state);
        }

        public SupervisorReadiness GetReadinessState(int supervisorID)
        {
            SupervisorReadiness readiness;
            if (!supervisors.TryGetValue(supervisorID, out readiness))
            {
                throw new ArgumentException("No supervisor " + supervisorID);
            }
            return readiness;
        }

        private void SetReadiness(int supervisorID, SupervisorReadiness readiness, RemoteCallBackHandler cb, object state)
        {
            var result = new CallBackResult(readiness);
            if (supervisors.ContainsKey(supervisorID))
            {
                supervisors[supervisorID] = readiness;
            }
            else
            {
                result.Exception = new ArgumentException("No supervisor " + supervisorID);
            }
            if (cb != null)
            {
                cb.CallBackFunction(supervisorID, state, result, true);
            }
        }

        #endregion
    

        #region IStatisticsService

        /// <summary>
        /// Answers with the provider's table: one row for each id asked, a column for each
        /// variable asked, no figures.
        /// </summary>
        public ISDPDataTable RunStatisticalDataProvider(StatisticalDataProvider dataProvider)
        {
            return dataProvider.SetToSDPDataTable();
        }

        private const string Legacy = "The legacy statistics queries are not served by the stand-in.";

        [Obsolete(Legacy)] IStatisticsQueue IStatisticsService.GetQueueInfo(int agentID) { throw new NotSupportedException(Legacy); }
        [Obsolete(Legacy)] IStatisticsAgentTeamTodayInteractionAverages IStatisticsService.AgentTeamTodayInteractionAverages(int agentID) { throw new NotSupportedException(Legacy); }
        [Obsolete(Legacy)] IStatisticsAgentCalls IStatisticsService.AgentCalls(int agentID) { throw new NotSupportedException(Legacy); }
        [Obsolete(Legacy)] IStatisticsPredictive IStatisticsService.GetPredictiveStatistics(int serviceID) { throw new NotSupportedException(Legacy); }
        [Obsolete(Legacy)] IStatisticsMonitor IStatisticsService.GetMonitorStatistics(int serviceID) { throw new NotSupportedException(Legacy); }
        [Obsolete(Legacy)] IStatisticsRouter IStatisticsService.GetRouterStatistics(int serviceID) { throw new NotSupportedException(Legacy); }
        [Obsolete(Legacy)] IStatisticsPredictiveSupervisor IStatisticsService.GetSupervisorPredictiveStatistics(int serviceID) { throw new NotSupportedException(Legacy); }
        [Obsolete(Legacy)] IStatisticsOneAdmin IStatisticsService.GetOneAdminStatistics() { throw new NotSupportedException(Legacy); }
        [Obsolete(Legacy)] IStatisticsQueryList IStatisticsService.RunQuery(IStatisticsQueryList queryList) { throw new NotSupportedException(Legacy); }
        [Obsolete(Legacy)] bool IStatisticsService.Reset() { throw new NotSupportedException(Legacy); }
        [Obsolete(Legacy)] bool IStatisticsService.ResetInstance() { throw new NotSupportedException(Legacy); }

        #endregion
    }
}
