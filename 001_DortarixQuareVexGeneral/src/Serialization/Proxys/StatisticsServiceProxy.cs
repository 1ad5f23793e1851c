using System;
using System.Reflection;
using Dortarix.QuareVex.General.Statistics;
using Dortarix.QuareVex.General.Statistics.DataProvider;

namespace Dortarix.QuareVex.General.Serialization.Proxys
{
	/// <summary>
	/// Proxy using for communications with the remote <c>StatisticsService</c> class running on the RemotingServer component.
	/// </summary>
	public class StatisticsServiceProxy : Proxy<IStatisticsService>, IStatisticsService, IInternalNotifierReceiver
	{
		/// <summary>
		/// Proxy constructor.
		/// </summary>
		public StatisticsServiceProxy()
			: base(-1, 2009) { }

		#region IStatisticsService Members

		/// <summary>
		/// Call <c>StatisticsService.GetQueueInfo(int)</c> method.
		/// </summary>
		/// <param name="agentID">The agent ID.</param>
		/// <returns></returns>
		[Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
		public IStatisticsQueue GetQueueInfo(int agentID) { return (IStatisticsQueue)SyncRequest(MethodBase.GetCurrentMethod().Name, agentID); }

		/// <summary>
		/// Call <c>StatisticsService.AgentTeamTodayInteractionAverages(int)</c> method.
		/// </summary>
		[Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
		public IStatisticsAgentTeamTodayInteractionAverages AgentTeamTodayInteractionAverages(int agentID) { return (IStatisticsAgentTeamTodayInteractionAverages)SyncRequest(MethodBase.GetCurrentMethod().Name, agentID); }

		/// <summary>
		/// Call <c>StatisticsService.AgentCalls(int)</c> method.
		/// </summary>
		[Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
		public IStatisticsAgentCalls AgentCalls(int agentID) { return (IStatisticsAgentCalls)SyncRequest(MethodBase.GetCurrentMethod().Name, agentID); }

		/// <summary>
		/// Gets the predictive statistics.
		/// </summary>
		/// <param name="serviceID">The service ID.</param>
		/// <returns></returns>
		[Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
		public IStatisticsPredictive GetPredictiveStatistics(int serviceID) { return (IStatisticsPredictive)SyncRequest(MethodBase.GetCurrentMethod().Name, serviceID); }

		/// <summary>
		/// Gets the monitor statistics.
		/// </summary>
		/// <param name="serviceID">The service ID.</param>
		/// <returns></returns>
		public IStatisticsMonitor GetMonitorStatistics(int serviceID) { return (IStatisticsMonitor)SyncRequest(MethodBase.GetCurrentMethod().Name, serviceID); }

		/// <summary>
		/// Gets the router statistics.
		/// </summary>
		/// <param name="serviceID">The service ID.</param>
		/// <returns></returns>
		public IStatisticsRouter GetRouterStatistics(int serviceID) { return (IStatisticsRouter)SyncRequest(MethodBase.GetCurrentMethod().Name, serviceID); }

		/// <summary>
		/// Gets the supervisor predictive statistics.
		/// </summary>
		/// <param name="serviceID">The service ID.</param>
		/// <returns></returns>
		[Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
		public IStatisticsPredictiveSupervisor GetSupervisorPredictiveStatistics(int serviceID) { return (IStatisticsPredictiveSupervisor)SyncRequest(MethodBase.GetCurrentMethod().Name, serviceID); }

		/// <summary>
		/// Gets the one admin statistics.
		/// </summary>
		/// <returns></returns>
		public IStatisticsOneAdmin GetOneAdminStatistics() { return (IStatisticsOneAdmin)SyncRequest(MethodBase.GetCurrentMethod().Name); }

		/// <summary>
		/// Call <c>StatisticsService.RunQuery(IStatisticsQueryList)</c> method.
		/// </summary>
		/// <param name="queryList"></param>
		/// <returns></returns>
		[Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
		public IStatisticsQueryList RunQuery(IStatisticsQueryList queryList) { return (IStatisticsQueryList)SyncRequest(MethodBase.GetCurrentMethod().Name, queryList); }

		/// <summary>
		/// Call <c>StatisticsService.Reset()</c> method.
		/// Clears all statistics and prepare to receive notifications of presence, state and statistics.
		/// </summary>
		/// <returns></returns>
		public bool Reset() { return (bool)SyncRequest(MethodBase.GetCurrentMethod().Name); }

		/// <summary>
		/// Call <c>StatisticsService.ResetInstance()</c> method.
		/// Clears statistics associated with this instance and prepares to receive notifications of presence, state and statistics.
		/// </summary>
		/// <returns></returns>
		public bool ResetInstance() { return (bool)SyncRequest(MethodBase.GetCurrentMethod().Name); }

		/// <summary>
		/// Call <c>StatisticsService.RunStatisticalDataProvider(StatisticalDataProvider)</c> method.
		/// Computes the statistics of a data provider.
		/// </summary>
		/// <param name="dataProvider">The data provider to compute.</param>
		public ISDPDataTable RunStatisticalDataProvider(StatisticalDataProvider dataProvider) { return (ISDPDataTable)SyncRequest(MethodBase.GetCurrentMethod().Name, dataProvider); }

		/// <summary>
		/// Call <c>StatisticsService.RunStatisticalDataProvider(StatisticalDataProvider,int)</c> method.
		/// Computes the statistics of a data provider.
		/// </summary>
		/// <param name="dataProvider">The data provider to compute.</param>
		/// <param name="requestTimeout">The request timeout.</param>
		public ISDPDataTable RunStatisticalDataProvider(StatisticalDataProvider dataProvider, int requestTimeout)
		{ return (ISDPDataTable)SyncRequest<IStatisticsService>(requestTimeout, MethodBase.GetCurrentMethod().Name, dataProvider); }

		#endregion

		#region INotifierEventHandlers Members

		/// <summary>
		/// Call <c>IInternalNotifierReceiver.OnAnyNotification</c> method.
		/// </summary>
		public void OnAnyNotification(object sender, NotifierServiceEventArgs e)
		{ AsyncRequest<IInternalNotifierReceiver>(MethodBase.GetCurrentMethod().Name, sender, e); }

		#endregion
	}
}
