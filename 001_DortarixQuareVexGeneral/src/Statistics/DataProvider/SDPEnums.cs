/*
 * Numbers the statistical data provider's vocabulary: the kind of result table, the query
 * parameter codes, the row set a table starts from and the variables it can observe.
 * ISDPQueryCriteria.Parameter holds an SDPQueryParameter value as a plain int, so members here are
 * matched by number. In each enum only the first member is set explicitly to 0, and the rest take
 * consecutive values in declaration order.
 */
using System;

namespace Dortarix.QuareVex.General.Statistics.DataProvider
{
	/// <summary>
	/// Types of statistical data provider tables.
	/// </summary>
	public enum SDPDataTableType
	{
		/// <summary>
		/// Later members take 1, 2, 3 and so on, so ContactListsSDPDT is 13; inserting a member in
		/// the middle changes the number of every member after it.
		/// </summary>
		SDPDT = 0,
		ServiceSDPDT,
		ServiceInboundSDPDT,
		ServiceOutboundSDPDT,
		ServiceOutPredictiveSDPDT,
		AgentSDPDT,
		TeamSDPDT,
		SiteSDPDT,
		QueueSessionsSDPDT,
		SkillSDPDT,
		ServiceAgentSDPDT,
		InstanceOverviewSDPDT,
		ServicePredictiveSessionsSDPDT,
		ContactListsSDPDT
	}

	/// <summary>
	/// Parameters of a statistical data provider query.
	/// </summary>
	public enum SDPQueryParameter
	{
		/// <summary>
		/// Values run from 0 to 12, with GlobalIDs at 11 and ListID at 12. AgentID, ServiceID and
		/// ListID share names with SDPVariable members that have other numbers (AgentID is 122
		/// there), so a value cannot be cast between the two enums.
		/// </summary>
		AgentID = 0,
		ServiceID,
		TimeWindow,
		MinAlertingSeconds,
		MaxAlertingSeconds,
		AfterSLA,
		ServiceType,
		TeamID,
		SessionID,
		SiteID,
		SkillID,
		GlobalIDs,
		ListID
	}

	/// <summary>
	/// Definitions of the rows of a statistical data provider table.
	/// </summary>
	public enum SDPRowsIDsDefinition
	{
		/// <summary>
		/// None at 0 makes the default value of an unset field mean no row definition; AllAgents is
		/// 1 and RunningInstances is 12.
		/// </summary>
		None = 0,
		AllAgents,
		AgentsLogged,
		AgentsSignedIn,
		AgentsReady,
		AllServices,
		StartedServices,
		AllTeams,
		AllSites,
		AllSkills,
		AllSessions,
		AllInstances,
		RunningInstances
	}

	/// <summary>
	/// Variables observed by a statistical data provider.
	/// </summary>
	public enum SDPVariable
	{
		/// <summary>
		/// Each value equals the member's position counted from 0, so AgentsWrapupCount is 7, and
		/// groups such as LoginTimeTotal, Max, Avg and Count take four consecutive values starting
		/// at 20.
		/// </summary>
		AgentsLoggedCount = 0,
		AgentsReadyCount,
		AgentsNotReadyCount,
		AgentsSignedInCount,
		AgentsAvailableCount,
		AgentsIdleCount,
		AgentsBusyCount,
		AgentsWrapupCount,
		AgentsPreviewingCount,
		AgentsReservedCount,
		AgentState,
		AgentStateTime,
		AgentLoggedState,
		AgentLoggedStateTime,
		AgentSignedState,
		AgentSignedStateTime,
		AgentReadinessState,
		AgentReadinessStateTime,
		AgentNotReadyReason,
		AgentNotReadyReasonTime,
		LoginTimeTotal,
		LoginTimeMax,
		LoginTimeAvg,
		LoginTimeCount,
		NotReadyTimeTotal,
		NotReadyTimeMax,
		NotReadyTimeAvg,
		NotReadyTimeCount,
		ReadyTimeTotal,
		ReadyTimeMax,
		ReadyTimeAvg,
		ReadyTimeCount,
		AvailableTimeTotal,
		AvailableTimeMax,
		AvailableTimeAvg,
		AvailableTimeCount,
		WaitingTimeTotal,
		WaitingTimeMax,
		WaitingTimeAvg,
		WaitingTimeCount,
		SignInTimeTotal,
		SignInTimeMax,
		SignInTimeAvg,
		SignInTimeCount,
		AlertingTimeTotal,
		AlertingTimeMax,
		AlertingTimeAvg,
		AlertingTimeCount,
		TalkTimeTotal,
		TalkTimeMax,
		TalkTimeAvg,
		TalkTimeCount,
		WrapupTimeTotal,
		WrapupTimeMax,
		WrapupTimeAvg,
		WrapupTimeCount,
		HoldTimeTotal,
		HoldTimeMax,
		HoldTimeAvg,
		HoldTimeCount,
		SupervisorHelpTimeTotal,
		SupervisorHelpTimeMax,
		SupervisorHelpTimeAvg,
		SupervisorHelpTimeCount,
		HandledAlertingTimeTotal,
		HandledAlertingTimeMax,
		HandledAlertingTimeAvg,
		HandledAlertingTimeCount,
		AbandonedAlertingTimeTotal,
		AbandonedAlertingTimeMax,
		AbandonedAlertingTimeAvg,
		AbandonedAlertingTimeCount,
		ManualTalkTimeTotal,
		ManualTalkTimeMax,
		ManualTalkTimeAvg,
		ManualTalkTimeCount,
		/// <summary>
		/// QueueTime does not follow the Total, Max, Avg, Count pattern: QueueLength and
		/// QueuePosition sit between Max (77) and Avg (80), and QueueTimeExpected follows where a
		/// Count would be.
		/// </summary>
		QueueTimeTotal,
		QueueTimeMax,
		QueueLength,
		QueuePosition,
		QueueTimeAvg,
		QueueTimeExpected,
		ServiceLevelCallFormula1,
		ServiceLevelCallFormula2,
		ServiceLevelCallFormula3,
		ServiceLevelMailFormula1,
		ServiceLevelMailFormula2,
		ServiceLevelMailFormula3,
		ServiceLevelIMFormula1,
		ServiceLevelIMFormula2,
		ServiceLevelIMFormula3,
		InteractionsHandledTotal,
		InteractionsAbandonedTotal,
		InteractionsRejectedTotal,
		InteractionsCancelledTotal,
		InteractionsOverflowedTotal,
		InteractionsDialedTotal,
		NuisanceRatio,
		BusinessOutcomesCount,
		MediaOutcomesCount,
		SessionOutcomesCount,
		OutboundCallsPredictive,
		OutboundCallsPower,
		OutboundCallsRetention,
		OutboundCallsRouting,
		OutboundCallsParked,
		AgentAllocationRatio,
		ServiceState,
		SkillsAvailable,
		From,
		To,
		MediaType,
		QueuePriority,
		RequiredAgent,
		RequiredExtension,
		RequiredSkills,
		AgentExtension,
		AgentInteraction,
		Name,
		InteractionType,
		ServiceName,
		AgentName,
		AgentID,
		SiteName,
		AgentSiteName,
		ServiceID,
		CallSiteID,
		AgentSiteID,
		DeliveredQueueTimeTotal,
		DeliveredQueueTimeMax,
		DeliveredQueueTimeAvg,
		DeliveredQueueTimeCount,
		PreviewTimeTotal,
		PreviewTimeMax,
		PreviewTimeAvg,
		PreviewTimeCount,
		StartedServicesCount,
		ActiveSessionsCount,
		ActiveSessionsAudioVideoCount,
		SuccessRate,
		EnqueueRate,
		CallSetupAvg,
		CallIVRAvg,
		CallsEnqueued,
		TriesBusy,
		TriesConnected,
		TriesInvalidNumber,
		TriesNoAnswer,
		TriesVoiceMail,
		TriesFax,
		TriesReject,
		TriesNotReachable,
		/// <summary>
		/// The obsolete member keeps its slot at 152, so AgentWorkstationID stays 153 and
		/// EnqueuedTimeMax stays 187; deleting it would lower every later value by one.
		/// </summary>
		[Obsolete("Not in use anymore")]
		ReadyOnStartedPredictiveServices,
		AgentWorkstationID,
		AgentWorkstationName,
		AgentWorkstationDomainName,
		HistoricalQueueTimeTotal,
		HistoricalQueueTimeMax,
		HistoricalQueueTimeAvg,
		HistoricalQueueTimeCount,
		ParkTimeTotal,
		ParkTimeMax,
		ParkTimeAvg,
		ParkTimeCount,
		ListID,
		ContactConnectedCount,
		ContactNewCount,
		ContactRescheduledCount,
		ContactDiscardedCount,
		ContactBusyCount,
		ContactCancelledCount,
		ContactLocalErrorCount,
		ContactServiceUnavailableCount,
		ContactHandledCount,
		ContactFaxCount,
		ContactInvalidNumberCount,
		ContactNoAnswerCount,
		ContactNotReachableCount,
		ContactNuisanceCount,
		ContactRejectedCount,
		ContactVoiceMailCount,
		ContactOtherCount,
		ContactFailedCount,
		ContactDoneCount,
		ReadyOnStartedOutboundServices,
		ActiveSessionsEMailCount,
		ActiveSessionsIMCount,
		EnqueuedTimeMax
	}
}
