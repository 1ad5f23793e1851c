/*
 * Read-only configuration of one service. It covers identity and type, time service factors for
 * each channel, hold media, answer and accept timeouts, and recording percentages. It also covers
 * URL parameter names, predictive tuning values, routing factors, shelf movement per media kind,
 * message data and wrap-up options. Several older members are marked Obsolete and name a
 * replacement in this same interface. No setters are declared, so implementers decide how values
 * are filled.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Xml.Serialization;

using Dortarix.Tools;

namespace Dortarix.QuareVex.General
{
    public interface IServiceData
    {
        /// <summary>
        /// Get the Service ID.
        /// </summary>
        int ServiceID { get; }

        /// <summary>
        /// Get the Service Name.
        /// </summary>
        string ServiceName { get; }

        /// <summary>
        /// Get the WrapUp TimeOut.
        /// </summary>
        int WrapUpTimeOut { get; }

        /// <summary>
        /// Get the Script URL.
        /// </summary>
        string ScriptUrl { get; }

        /// <summary>
        /// Get the Service Type (Inbound or Prediction).
        /// </summary>
        ServiceType Type { get; }

        /// <summary>
        /// List of DNISes associated to this service.
        /// </summary>
        [Obsolete("Use DNISDataList instead.", false)]
        ArrayList ServiceDNISList { get; }

        /// <summary>
        /// Get the Call Service Level.
        /// </summary>
        [Obsolete("Use CallTSF instead.", false)]
        int CallServiceLevel { get; }

        /// <summary>
        /// Get the E-Mail Service Level.
        /// </summary>
        [Obsolete("Use EMailTSF instead.", false)]
        int EMailServiceLevel { get; }

        /// <summary>
        /// Call, e-mail and IM each have their own ITimeServiceFactor. These replace the obsolete
        /// CallServiceLevel and EMailServiceLevel ints; IM has no older int counterpart.
        /// </summary>
        ITimeServiceFactor CallTSF { get; }

        ITimeServiceFactor EMailTSF { get; }

        ITimeServiceFactor IMTSF { get; }

        int AgentIdleThreshold { get; }

        string HoldAudioFile { get; }

        string HoldVideoFile { get; }

        string OutgoingAddress { get; }

        string AudioPrefix { get; }

        string VideoPrefix { get; }

        /// <summary>
        /// Obsolete with a warning only. MessageDataList below groups Facebook, Twitter, data
        /// interaction and e-mail data instead.
        /// </summary>
        [Obsolete("This property is deprecated. Use the 'MessageDataList' object instead.")]
        IMailboxList Mailboxes { get; }

        int EmailAcceptTimeout { get; }

        int InteractionTimeout { get; }

        double MaximumNuisanceRatio { get; }

        int NuisanceTimeout { get; }

        int LaunchContactsThreshold { get; }

        int NumberOfContactsToFetch { get; }

        int MinimumNumberOfContacts { get; }
        
        int MinimumNumberOfContactsTimeWindow { get; }

        string ContactsWebServiceURL { get; }

        bool UseContactsWebService { get; }

        ServiceAddressTypePriorityRule AddressTypePriorityRule { get; }
        
        [Obsolete("This property is deprecated.")]
        bool RemoteService { get; }

        /// <summary>
        /// Timeout to Answer a Phone Call. (In Seconds).
        /// </summary>
        int InternalAnswerTimeout { get; }

        /// <summary>
        /// Timeout to Answer a Phone Call. (In Seconds).
        /// </summary>
        int LocalAnswerTimeout { get; }

        /// <summary>
        /// No unit is documented here, unlike the internal and local answer timeouts above, which
        /// state seconds.
        /// </summary>
        int RemoteAnswerTimeout { get; }

        /// <summary>
        /// RecordCallsPercentage and RecordScreenPercentage replace the obsolete CallRecord and
        /// ScreenRecord booleans. They are ints rather than on/off flags.
        /// </summary>
        int RecordCallsPercentage { get; }

        int RecordScreenPercentage { get; }

        bool OpenServiceScriptOnDeliver { get; }

        bool EnableQueueRecording { get; }

        bool EnableEmailAddressAutoCompletion { get; }

        /// <summary>
        /// Twelve UrlParam getters follow. They cover agent session ID, agent ID, agent name,
        /// service ID, service name, from, from display name, to, to display name, contact ID, list
        /// ID and session ID.
        /// </summary>
        string UrlParamAgentSessionID { get; }

        string UrlParamAgentID { get; }

        string UrlParamAgentName { get; }

        string UrlParamServiceID { get; }

        string UrlParamServiceName { get; }

        string UrlParamFrom { get; }

        string UrlParamFromDisplayName { get; }

        string UrlParamTo { get; }

        string UrlParamToDisplayName { get; }

        string UrlParamContactID { get; }

        string UrlParamListID { get; }

        string UrlParamSessionID { get; }

        bool ShowEmails { get; }

        /// <summary>
        /// Return the preview timeout in seconds.
        /// </summary>
        int PreviewTimeout { get; }

        int ContactRuleID { get; }

        bool AutoCloseSessionsWithoutScript { get; }

        bool OutOfResourcesPrevention { get; }

        bool OnDemandWrapup { get; }

        bool ShowAutomaticRecording { get; }

        [Obsolete("This property is deprecated. Use the 'RecordCallsPercentage' property instead.")]
        bool CallRecord { get; }

        /// <summary>
        /// Nullable bool, so implementers and callers must handle null as a third value besides
        /// true and false.
        /// </summary>
        bool? DisconnectOnRecordingFail { get; }

        [Obsolete("This property is deprecated. Use the 'RecordScreenPercentage' property instead.")]
        bool ScreenRecord { get; }

        string ChromaKeyProfileFilename { get; }

        string ChargingNumber { get; }

        bool Anonymous { get; }

        /// <summary>
        /// A TimeZoneInfo rather than a name string, so callers can convert times with it directly.
        /// </summary>
        TimeZoneInfo TimeZone { get; }

        bool UseRefer { get; }

        bool AutoAnswer { get; }

        string AutoAnswerTonePath { get; }

        int AutoAnswerDelay { get; }

        double ControlCancel { get; }

        double ControlLoad { get; }
        
        double CurrentSuccessRateWeight { get; }

        double LoadingFactorAccelerator { get; }

        double LoadingFactorDecelerator { get; }

        double MinimumProbabilityConnectingSession { get; }

        double MinimumProbabilityEndingSession { get; }

        int OutboundAccelerationControl { get; }
        
        /// <summary>
        /// The minimum and maximum form a pair. Both are short, so each holds at most 32767.
        /// </summary>
        short MinConnectingPredictiveSessionsPerAgent { get; }
        
        short MaxConnectingPredictiveSessionsPerAgent { get; }

        bool AllAgentsReceiveWrapUp { get; }

        /// <summary>
        /// Eight int values follow: three prefixed Session, three prefixed Agent, plus TimeInQueue
        /// and AdjustmentRate.
        /// </summary>
        int SessionPriority { get; }

        int SessionSkills { get; }

        int TimeInQueue { get; }

        int SessionSite { get; }

        int AgentSkills { get; }

        int AgentSite { get; }

        int AgentIdleTime { get; }

        int AdjustmentRate { get; }

        /// <summary>
        /// Returns the service level formula.
        /// </summary>
        Dortarix.QuareVex.General.Statistics.ServiceLevelFormula ServiceLevelFormula { get; }

        /// <summary>
        /// Returns the service level time window.
        /// </summary>
        Dortarix.QuareVex.General.Statistics.TimeWindow ServiceLevelTimeWindow { get; }

        int SiteThreshold { get; }

        int ServicePriority { get; }

        ServiceSchedulePriorityContactsOrder ScheduledPriorityContactsOrder { get; }

        ServiceTopPriorityContactsOrder TopPriorityContactsOrder { get; }

        bool UseHomeTab { get; }

        bool NotReadyOnInactivity { get; }

        int NotReadyOnInactivityMinimumInteractionTime { get; }

        bool DefensiveIVR { get; }

        bool IVRChannels { get; }

        int IVRChannelsMax { get; }

        Boolean UseReadyAgents { get; }

        /// <summary>
        /// Ten shelf settings in two groups of five. Each group has one value per media kind:
        /// audio/video, IM, e-mail, social media and data. The first group is for moving private
        /// shelves to public, the second for moving the public shelf to the queue.
        /// </summary>
        int MovePrivateShelvesToPublicAudioVideo { get; }

        int MovePrivateShelvesToPublicIM { get; }

        int MovePrivateShelvesToPublicEmail { get; }

        int MovePrivateShelvesToPublicSocialMedia { get; }

        int MovePrivateShelvesToPublicData { get; }

        int MovePublicShelfToQueueAudioVideo { get; }

        int MovePublicShelfToQueueIM { get; }

        int MovePublicShelfToQueueEmail { get; }

        int MovePublicShelfToQueueSocialMedia { get; }

        int MovePublicShelfToQueueData { get; }

        int StatisticsServiceIDSource { get; }

        /// <summary>
        /// Replaces the obsolete Mailboxes member. Its four lists split message data by channel.
        /// </summary>
        IMessageDataList MessageDataList { get; }

        int DefaultListID { get; }

        /// <summary>
        /// Replaces the obsolete ServiceDNISList. Both are untyped ArrayLists, so elements need a
        /// cast when read.
        /// </summary>
        ArrayList DNISDataList { get; }

        bool ShuffleContacts { get; }

        bool UseServiceScheduleForOutboundTsl { get; }
        bool EnableRoutingScripts { get; }

        bool StopRecordingOnTransferOut { get; }

        ValidateAgentScript ValidateAgentScript { get; }

        /// <summary>
        /// HasExtendedWrapup goes with MaxExtendedWrapupTime and DefaultExtendedWrapupTime below.
        /// Neither time declares a unit.
        /// </summary>
        bool HasExtendedWrapup { get; }

        int MaxExtendedWrapupTime { get; }

        int DefaultExtendedWrapupTime { get; }

        bool WrapupNotConnected { get; }
    }
}
