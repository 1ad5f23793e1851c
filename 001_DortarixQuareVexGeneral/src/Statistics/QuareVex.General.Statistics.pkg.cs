using System;
using System.Diagnostics.CodeAnalysis;
using System.Collections;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Net.Sockets;
using Dortarix.Tools;
using Dortarix.Tools.DB;
using System.Diagnostics.CodeAnalysis;

using Dortarix.QuareVex.General;
using Dortarix.QuareVex.General.Statistics.Serialization;
using System.Linq;

namespace Dortarix.QuareVex.General.Statistics
{
	#region Interfaces

	/// <summary>
	/// DEPRECATED.
	/// This interface is deprecated. Use DataProviders objects to create queries to StatisticsService.<br/>
	/// This interface declares the parameters of a statistics query.
	/// An object implementing this interface is internally created from a StatisticsQueryCriteria fragment of a XML query.<br/>
	/// See KBSM-193.
	/// </summary>
	[System.Runtime.InteropServices.ComVisible(false)]
	[System.Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
	public interface IStatisticsQueryCriteria
	{
		// XML tag (use this name as key)
		int Parameter { get; set; } // defined at StatisticsQueryParameter enum

		// Single value of Int type
		int Value { get; set; }

		// Single value of string type
		object ObjValue { get; set; }

		// Non-aggregated list of Int values.
		// Statistics core should iterate this list to get/process 
		// a per-criteria list of statistics.
		[SuppressMessage("Microsoft.Usage", "CA2227:CollectionPropertiesShouldBeReadOnly", Justification = "Set can be used by an external application to query statisticsService.")]
		IList ValueList { get; set; }

		//Non-aggregated list of Int values.
		// Statistics core should iterate this list to get/process 
		// a per-criteria list of statistics.
		[SuppressMessage("Microsoft.Usage", "CA2227:CollectionPropertiesShouldBeReadOnly", Justification = "Set can be used by an external application to query statisticsService.")]
		List<int> CriteriaValueList { get; set; }

		// This attribute will be added to all generated rows.
		// If it is null, then 1st criteria's name will be used.
		string ValueName { get; set; }

		// Returns a copy of this object.
		object Clone();
	}

	/// <summary>
	/// DEPRECATED.
	/// This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.<br/>
	/// This interface declares a container for IStatisticsQueryCriteria objects.<br/>
	/// An object implementing this interface is internally created from a StatisticsQueryCriteriaList fragment of a XML query.<br/>
	/// See KBSM-193.
	/// </summary>
	[System.Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
	public interface IStatisticsQueryCriteriaList
	{
		int Count { get; }
		IStatisticsQueryCriteria this[int index] { get; set; }
		void Add(IStatisticsQueryCriteria criteria);
		/// <summary>
		/// Clone returns object, so callers cast the copy back to IStatisticsQueryCriteriaList.
		/// </summary>
		object Clone();
	}

	/// <summary>
	/// DEPRECATED.
	/// This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.<br/>
	/// This interface declares an one-level container.<br/>
	/// It aggregates two kind of queries:<br/>
	/// (1) IStatisticsQueries <br/>
	/// and <br/>
	/// (2) IStatisticsQueryTables <br/>
	/// Objects can be added to this container in random order.<br/>
	/// An IStatisticsQueryList object is the return value of IStatisticsService::RunQuery - see KBSM-193.
	/// </summary>
	[System.Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
	public interface IStatisticsQueryList
	{
		int Count { get; }

		// Query or Table object
		object this[int index] { get; set; }

		/// <summary>
		/// The two Add overloads let queries and tables be mixed in any order. The indexer returns
		/// object, so a reader must check each element's type before casting it.
		/// </summary>
		void Add(IStatisticsQuery query);
		void Add(IStatisticsQueryTable table);
	}

	/// <summary>
	/// DEPRECATED.
	/// This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.<br/>
	/// This interface declares a query and contains one o more values of input data, IDs.<br/>
	/// An IStatisticsQuery is the basic element to perform query - see IStatisticsQueryTable.<br/>
	/// </summary>
	[System.Runtime.InteropServices.ComVisible(false)]
	[System.Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
	public interface IStatisticsQueryTable
	{
		/// <summary>
		/// Identity information which will be appended to each record in IStatisticsQueryList.
		/// </summary>
		object Id { get; set; }

		int Count { get; }
		/// <summary>
		/// Keys, Values and GetEnumerator return nested types of Dictionary&lt;Object,
		/// List&lt;IStatisticsQuery&gt;&gt;, so any implementation has to be backed by a Dictionary
		/// with exactly that key and value type.
		/// </summary>
		Dictionary<Object, List<IStatisticsQuery>>.KeyCollection Keys { get; }
		Dictionary<Object, List<IStatisticsQuery>>.ValueCollection Values { get; }

		List<IStatisticsQuery> this[object key] { get; set; }

		/// <summary>
		/// Each key maps to a whole list of queries, never to a single one; Add and the indexer
		/// setter both take the list.
		/// </summary>
		void Add(Object key, List<IStatisticsQuery> value);
		object Clone();
		bool Contains(Object key);
		bool ContainsKey(Object key);
		bool ContainsValue(List<IStatisticsQuery> value);
		/// <summary>
		/// A public GetEnumerator is enough for foreach over the table. Each item is a KeyValuePair
		/// of the key object and its query list.
		/// </summary>
		Dictionary<Object, List<IStatisticsQuery>>.Enumerator GetEnumerator();
		void Remove(Object key);
	}

	/// <summary>
	/// DEPRECATED.
	/// This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.<br/>
	/// This interface declares a container for statistics query results.
	/// </summary>
	[System.Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
	public interface IStatisticsQueue
	{
		// Statistics query results are two dbColumn (int) results, or one dbColumn (string) result:
		//	<dbColumn (int)>	<dbColumn (int)>	(a) e.g. AgentsLogged, 12
		//                      <dbColumn (string)>	(b) e.g. LongestCallServiceName, "SalesService"
		// (a) will end up with an SQL dataSet composed of: RecordNum + values of reserved keywords (parameters, variables...)
		// + <value1> + <value2>, e.g. 1, 1.999009, 12
		// (b) will end up with an SQL dataSet composed of: RecordNum + values of reserved keywords (parameters, variables...)
		// + <dbColumn string>, e.g. 1, "SalesService"
		// Either a/o b values are read from DataRows[0], e.g. LongestXXX queries must agregate results at the StatisticsServer.

		int ReadyServicesCount { get; }
		int CallsInQueue { get; }
		int MaxTimeInQueue { get; }
		int AbandonCalls { get; }

		StatisticsException NotReadyToAnswerException { get; }
	}

	#endregion

	#region Router Interfaces & Enums

	/// <summary>
	/// DEPRECATED.
	/// This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.<br/>
	/// This interface extends the IStatisticsQueue interface by adding the Route Statistics
	/// data that can be sent back to the Router Service.
	/// </summary>	
	public interface IStatisticsRouter
	{
		int AgentsReady { get; }
		double AvgServiceTime { get; }
		double CallsPerSec { get; }

		StatisticsException NotReadyToAnswerException { get; }
	}

	#endregion

	#region Service Interfaces & Enums

	/// <summary>
	/// Query service level formulas.
	/// </summary>
	public enum ServiceLevelFormula
	{
		/// <summary>
		/// Signified calls taken from the queue in less than a
		/// specified number of seconds from the time they entered the
		/// queue divided by total inbound calls + inbound calls
		/// abandoned after SLA
		/// </summary>
		Formula1,

		/// <summary>
		/// Signified calls answered in less than a specified number of
		/// seconds from the time they entered the queue divided by
		/// total inbound calls offered (including all abandoned calls)
		/// </summary>
		Formula2,

		/// <summary>
		///	Signified calls answered in less than a specified number of
		///	seconds from the time they entered the queue divided by
		///	total inbound calls offered minus inbound flow-out calls
		/// </summary>
		Formula3
	}

	/// <summary>
	/// Service level types.
	/// </summary>
	public enum ServiceLevelType
	{
		/// <summary>
		/// Calls service level.
		/// </summary>
		Call,
		/// <summary>
		/// E-mails service level.
		/// </summary>
		Mail,
		/// <summary>
		/// IM service level.
		/// </summary>
		IM
	}

	/// <summary>
	/// Query service time formula.
	/// </summary>
	[Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
	[SuppressMessage("Microsoft.Naming", "CA1717:OnlyFlagsEnumsShouldHavePluralNames")]
	public enum ServiceTimeFormula
	{
		/// <summary>
		/// Returns total talk time of all inbound calls during the last hour of a given time window
		/// </summary>
		Total,
		/// <summary>
		/// Returns a maximum node time for inbound calls during the last hour of a given time window
		/// </summary>
		Max,
		/// <summary>
		/// Returns average talk time of all inbound calls during the last hour of a given time window
		/// </summary>
		Average,
		/// <summary>
		/// Returns average of maximum node time for inbound calls during a given time window
		/// </summary>
		AvgMax,
		/// <summary>
		/// Returns average of minimum node time for inbound calls during a given time window
		/// </summary>
		AvgMin
	}

	/// <summary>
	/// Query service types
	/// </summary>
	public enum ServiceTypeFormula
	{
		/// <summary>
		/// Statistics of inbound calls.
		/// </summary>
		Inbound,
		/// <summary>
		/// Statistics of outbound calls.
		/// </summary>
		Outbound,
		/// <summary>
		/// Statistics of predictive calls.
		/// </summary>
		Predictive
	}

	/// <summary>
	/// DEPRECATED.
	/// This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.<br/>
	/// QueryParameter declares the parameters of a statistics query.
	/// An object of this enum is internally created from a StatisticsQueryCriteria XML query.<br/>
	/// See KBSM-193.
	/// </summary>
	[Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
	public enum StatisticsQueryParameter
	{
		/// <summary>
		/// Only AgentID is given a value; the rest count up from it, so ServiceID = 1, TimeWindow =
		/// 2, ServiceType = 10 and SkillID = 16. IStatisticsQueryCriteria.Parameter carries these
		/// as plain ints, so inserting or reordering a member changes what an existing code means.
		/// </summary>
		AgentID = 0,

		ServiceID,

		// Query time window
		TimeWindow,

		// Service level type (calls, mails, instant messaging) and parameters
		ServiceLevelType,
		ServiceLevelFormula,
		ServiceTimeFormula,
		MinAlertingSeconds,
		MaxAlertingSeconds,
		AfterSLA,
		State,

		// Service type (inbound, outbound, predictive) and parameters
		ServiceType,
		ServiceTypeFormula,

		ServicesList,

		TeamID,

		SessionID,

		SiteID,

		SkillID,

		// Spellings of the members above used by the legacy query classes
		AfterSLAFlag = AfterSLA,
		AlertingSecondsMax = MaxAlertingSeconds,
		AlertingSecondsMin = MinAlertingSeconds,
		QueryTimeWindow = TimeWindow,
		ServiceTypeID = ServiceType
	}

	/// <summary>
	/// DEPRECATED.
	/// This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.<br/>
	/// StatisticsVariable declares the value to be observed in a statistics query.
	/// An object of this enum is internally created from a StatisticsQueryCriteria XML query.<br/>
	/// These values are similar to those at Reporting Statistics Variables.<br/>
	/// See KBSM-193.
	/// </summary>
	[SuppressMessage("Microsoft.Naming", "CA1717:OnlyFlagsEnumsShouldHavePluralNames")]
	[Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
	public enum StatisticsVariable
	{
		/// <summary>
		/// Values are implicit, from AgentsLogged = 0 up to SkillsAvailable = 54. A variable
		/// inserted anywhere but after the last member renumbers every variable that follows it.
		/// </summary>
		AgentsLogged,
		AgentsReady,
		AgentsNotReady,
		AgentsAvailable,
		AgentStateCount,
		QueueLength,
		ServiceLevel,
		MaximumWaitingTime,
		AverageWaitingTime,
		InteractionsHandled,
		InteractionsAbandoned,
		InteractionsRejected,
		InteractionsOverflowed,
		InteractionsDialed,
		AnswerDelayTime,
		AbandonedDelayTime,
		AlertingTime,
		TalkTime,
		WrapUpTime,
		HoldTime,
		NotReadyTime,
		ReadyTime,
		LoginTime,
		AvailableTime,
		SupervisorHelpTime,
		DialledCallsTime,
		ExpectedWaiting,
		NuisanceRatio,
		BusinessOutcome,
		MediaOutcome,
		SessionOutcome,
		SignInTime,
		OutboundCallsPredictive,
		OutboundCallsPower,
		OutboundCallsRetention,
		OutboundCallsRouting,
		WaitingTime,
		AllAgentsState,
		AllAgentsNotReady,
		AllAgentsTalkTime,
		AllAgentsWrapUpTime,
		AllAgentsNotReadyTime,
		AllAgentsWaitingTime,
		AllServicesNames,
		AllAgentsNames,
		OutOfResourcesThreshold,
		QueuePosition,
		AgentsSignedIn,
		AllAgentsAvailableTime,
		AllAgentsAlertingTime,
		AllAgentsInteractionsHandled,
		AllAgentsInteractionsAbandoned,
		AllocationRatio,
		AllAgentsStateServicesList,
		SkillsAvailable
	}

	/// <summary>
	/// Available time windows for service statistics.
	/// </summary>
	public enum TimeWindow
	{
		/// <summary>
		/// Counters and events since last midnight.
		/// </summary>
		SinceMidNight,
		/// <summary>
		/// Return statistics for the time window specified in the configuration parameter file.
		/// </summary>
		StatisticsWindow,
		/// <summary>
		/// N days since this minute.
		/// </summary>
		NDays,
		/// <summary>
		/// N hours since this minute.
		/// </summary>
		NHours,
		/// <summary>
		/// N minutes since this minute.
		/// </summary>
		NMinutes,
		/// <summary>
		/// Statistics between both dates, inclusive.
		/// </summary>
		Between
	};

	/// <summary>
	/// Statistics service interface.
	/// </summary>
	public interface IStatisticsService
	{
		/// <summary>
		/// Obsolete with false only warns, so existing callers of this member still compile. The
		/// members marked true make every call a compile error, yet each class implementing
		/// IStatisticsService must still provide them.
		/// </summary>
		[Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", false)]
		IStatisticsQueue GetQueueInfo(int agentID);		

		[Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", false)]
		IStatisticsAgentTeamTodayInteractionAverages AgentTeamTodayInteractionAverages(int agentID);

		[Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", false)]
		IStatisticsAgentCalls AgentCalls(int agentID);

		[Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
		IStatisticsPredictive GetPredictiveStatistics(int serviceID);

		[Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
		IStatisticsMonitor GetMonitorStatistics(int serviceID);

		/// <summary>
		/// Returns the router statistics of a service. This method is
		/// used by the Router Service when requesting service state
		/// information for calculating routes.
		/// </summary>
		/// <param name="serviceID">The ID of the service.</param>
		/// <returns>The current statistics of the first agent found with
		/// an active session for the requested service.</returns>
		[Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
		IStatisticsRouter GetRouterStatistics(int serviceID);

		/// <summary>
		/// Returns the Predictive Outbound Calls Statistics of a service.
		/// </summary>
		/// <param name="serviceID">The ID of the service.</param>
		/// <returns>The current operational statistic of the first Supervisor found with
		/// an active session for the requested service.</returns>
		[Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
		IStatisticsPredictiveSupervisor GetSupervisorPredictiveStatistics(int serviceID);

		/// <summary>
		/// Returns the status of the OneAdmin.
		/// </summary>
		/// <returns>The current statistics of the OneAdmin.</returns>
		[Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", false)]
		IStatisticsOneAdmin GetOneAdminStatistics();

        /// <summary>
		/// Runs an IStatisticsQueryList object.
		/// </summary>
		/// <param name="queryList">The IStatisticsQueryList object to run.</param>
		/// <returns>An IStatisticsQueryList object containing the query results.</returns>
		/// <remarks>
		/// The returned object is the same object that was passed as an argument, where previous query criterias and 
		/// query values have been replaced with those of the run query.
		/// </remarks>
		/// <exception cref="InvalidCastException">If a StatisticsService client uses a query object before 
		/// framework >= 2.1, invalid query codes will return an InvalidCastException.</exception>
		[Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
		IStatisticsQueryList RunQuery(IStatisticsQueryList queryList);

		/// <summary>
		/// Reset all accumulative statistics (calls, average times).
		/// </summary>
		/// <returns>If the operation was performed correctly.</returns>
		bool Reset();

		/// <summary>
		/// Reset all accumulative statistics (calls, average times) from the instance it is associated.
		/// </summary>
		/// <returns>If the operation was performed correctly.</returns>
		bool ResetInstance();

		/// <summary>
		/// Runs an StatisticalDataProvider object.
		/// </summary>
		/// <param name="dataProvider">The StatisticalDataProvider object to run.</param>
		/// <returns>An ISDPDataTable with the results</returns>
		Dortarix.QuareVex.General.Statistics.DataProvider.ISDPDataTable RunStatisticalDataProvider(Dortarix.QuareVex.General.Statistics.DataProvider.StatisticalDataProvider dataProvider);

	}

	/// <summary>
	/// Signals if any idle agent has ANOTHER existing skill than the given skill,
	/// i.e. not including given agent's skills.
	/// </summary>
	public interface IStatisticsSkillsAvailable
	{
		string SkillName { get; }

		/// <summary>
		/// Being get-only stops the dictionary from being replaced, but its entries can still be
		/// changed through the returned reference.
		/// </summary>
		Dictionary<int, double> AgentsReadySkillLevel { get; }

		double MinimumProficiency { get; }
		double MaximumProficiency { get; }

	}

	/// <summary>
	/// Time statistics for today interactions.
	/// </summary>
	public interface IStatisticsTodayIteractionAverages
	{
	  /// <summary>
	  /// TimeSpan is a value type and cannot be null, so a day with no interactions must still
	  /// yield some concrete TimeSpan here.
	  /// </summary>
	  TimeSpan AverageSession { get; }
	  TimeSpan AverageTalk { get; }
	  TimeSpan AverageWrapup { get; }
	}

	#endregion
}
