/*
 * Presents a remote service's configuration through IServiceData without holding any of it
 * locally. Each property getter calls GetProperty with its own accessor name. GetProperty trims
 * that name and sends one synchronous request through the Proxy base, and the getter casts the
 * reply to its declared type. The only state used is the inherited ID, which holds the service ID
 * and goes with every request. Nothing is cached, so every read is a separate round trip, and two
 * reads of one property can return different values.
 */
using System;
using System.Collections.Generic;
using Dortarix.QuareVex.General.Statistics;
using System.Collections;
using Dortarix.QuareVex.General.Stateless;
using System.Reflection;

namespace Dortarix.QuareVex.General.Serialization.Proxys
{
    /// <summary>
    /// Marked serializable but declares no fields of its own, so a serialized copy carries only
    /// what the Proxy base stores.
    /// </summary>
    [Serializable]
    public class ServiceDataProxy : Proxy<IServiceDataStateless>, IServiceData
    {
        #region Constructor
        /// <summary>
        /// serviceID becomes the base ID and is sent as the first argument of every request;
        /// componentID is passed straight to the base.
        /// </summary>
        public ServiceDataProxy(int serviceID, int componentID)
            : base(serviceID, componentID) { }
        #endregion

        #region Deserialization constructor.
        /// <summary>
        /// Only forwards to the base, because this class has nothing of its own to restore.
        /// </summary>
        protected ServiceDataProxy(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
            : base(info, context) { }
        #endregion

        #region Methods
        /// <summary>
        /// Each getter passes its accessor name, for example get_WrapUpTimeOut, and Remove(0, 4)
        /// leaves WrapUpTimeOut. The request's method name is this method's own name, GetProperty,
        /// so every property shares one remote entry point and is told apart only by the trimmed
        /// name. A null name throws NullReferenceException, and a name shorter than four characters
        /// throws ArgumentOutOfRangeException, before anything is sent.
        /// </summary>
        public object GetProperty(string propertyName)
        {
            // Remove the get portion of the property being called.
            return SyncRequest(MethodBase.GetCurrentMethod().Name, new object[] { ID, propertyName.Remove(0, 4) });
        }
        #endregion

        /// <summary>
        /// Answered from the base ID with no request, unlike every other property here.
        /// </summary>
        public int ServiceID
        {
            get { return ID; }
        }

        /// <summary>
        /// The cast to string lets a null reply through as null, and a reply of another type throws
        /// InvalidCastException. Renaming this property changes the name sent (ServiceName), so the
        /// remote side must accept the new name.
        /// </summary>
        public string ServiceName
        {
            get { return (string)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        /// <summary>
        /// Unboxing to int needs a boxed int. A null reply throws NullReferenceException, and a
        /// boxed long or short throws InvalidCastException even when the number would fit. The same
        /// rule applies to each getter below that unboxes its reply straight to int, bool, double
        /// or short.
        /// </summary>
        public int WrapUpTimeOut
        {
            get { return (int)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public string ScriptUrl
        {
            get { return (string)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public ServiceType Type
        {
            get { return ((ServiceType)GetProperty(MethodBase.GetCurrentMethod().Name)); }
        }

        /// <summary>
        /// A reference cast, so null passes through, and any reply that is not an ArrayList throws
        /// InvalidCastException.
        /// </summary>
        public ArrayList ServiceDNISList
        {
            get { return (ArrayList)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        /// <summary>
        /// Takes two steps: reading CallTSF sends a GetProperty request for CallTSF, and Level is
        /// then read from the returned object. A null CallTSF reply throws NullReferenceException
        /// here.
        /// </summary>
        public int CallServiceLevel
        {
            get { return CallTSF.Level; }
        }

        /// <summary>
        /// Takes the same two steps as CallServiceLevel but through EMailTSF; IMTSF has no matching
        /// level property in this class.
        /// </summary>
        public int EMailServiceLevel
        {
            get { return EMailTSF.Level; }
        }

        /// <summary>
        /// Each read sends a fresh request, so code that needs several values from one factor
        /// should keep the returned reference instead of reading the property again.
        /// </summary>
        public ITimeServiceFactor CallTSF
        {
            get { return (ITimeServiceFactor)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public ITimeServiceFactor EMailTSF
        {
            get { return (ITimeServiceFactor)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public ITimeServiceFactor IMTSF
        {
            get { return (ITimeServiceFactor)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public int AgentIdleThreshold
        {
            get { return (int)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public string HoldAudioFile
        {
            get { return (string)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public string HoldVideoFile
        {
            get { return (string)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public string OutgoingAddress
        {
            get { return (string)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public string AudioPrefix
        {
            get { return (string)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public string VideoPrefix
        {
            get { return (string)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        /// <summary>
        /// The interface cast accepts any reply that implements IMailboxList, and null passes
        /// through.
        /// </summary>
        public IMailboxList Mailboxes
        {
            get { return (IMailboxList)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public string ExchangeServerURL
        {
            get { return (string)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public AuthenticationType ExchangeServerAuthenticationType
        {
            get { return (AuthenticationType)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public string ExchangeServerUserDomain
        {
            get { return (string)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public string ExchangeServerUserName
        {
            get { return (string)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public string ExchangeServerPassword
        {
            get { return (string)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public int MailboxPoolingInterval
        {
            get { return (int)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public int MailboxEmailThreshold
        {
            get { return (int)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public int EmailAcceptTimeout
        {
            get { return (int)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public int InteractionTimeout
        {
            get { return (int)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        /// <summary>
        /// Unboxing to double needs exactly a boxed double: a boxed int such as 3, or a boxed
        /// float, throws InvalidCastException rather than being converted.
        /// </summary>
        public double MaximumNuisanceRatio
        {
            get { return (double)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public int NuisanceTimeout
        {
            get { return (int)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public int LaunchContactsThreshold
        {
            get { return (int)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public int NumberOfContactsToFetch
        {
            get { return (int)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public int MinimumNumberOfContacts
        {
            get { return (int)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public int MinimumNumberOfContactsTimeWindow
        {
            get { return (int)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public string ContactsWebServiceURL
        {
            get { return (string)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        /// <summary>
        /// A null reply throws NullReferenceException when unboxed to bool, so a missing value
        /// shows up as an exception, not as false.
        /// </summary>
        public bool UseContactsWebService
        {
            get { return (bool)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public ServiceAddressTypePriorityRule AddressTypePriorityRule
        {
            get { return (ServiceAddressTypePriorityRule)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        /// <summary>
        /// Like the other bool getters, the value comes from a single request on each read and is
        /// not kept.
        /// </summary>
        public bool RemoteService
        {
            get { return (bool)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public int InternalAnswerTimeout
        {
            get { return (int)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public int LocalAnswerTimeout
        {
            get { return (int)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public int RemoteAnswerTimeout
        {
            get { return (int)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public int RecordCallsPercentage
        {
            get { return (int)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public bool OpenServiceScriptOnDeliver
        {
            get { return (bool)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public bool EnableQueueRecording
        {
            get { return (bool)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public bool EnableEmailAddressAutoCompletion
        {
            get { return (bool)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        /// <summary>
        /// Each UrlParam getter sends its own request under its own trimmed name, for example
        /// UrlParamAgentID, so reading all twelve costs twelve round trips.
        /// </summary>
        public string UrlParamAgentSessionID
        {
            get { return (string)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public string UrlParamAgentID
        {
            get { return (string)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public string UrlParamAgentName
        {
            get { return (string)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public string UrlParamServiceID
        {
            get { return (string)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public string UrlParamServiceName
        {
            get { return (string)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public string UrlParamFrom
        {
            get { return (string)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public string UrlParamFromDisplayName
        {
            get { return (string)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public string UrlParamTo
        {
            get { return (string)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public string UrlParamToDisplayName
        {
            get { return (string)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public string UrlParamContactID
        {
            get { return (string)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public string UrlParamListID
        {
            get { return (string)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public string UrlParamSessionID
        {
            get { return (string)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public bool ShowEmails
        {
            get { return (bool)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public int PreviewTimeout
        {
            get { return (int)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public int ContactRuleID
        {
            get { return (int)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public bool AutoCloseSessionsWithoutScript
        {
            get { return (bool)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public bool OutOfResourcesPrevention
        {
            get { return (bool)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public bool OnDemandWrapup
        {
            get { return (bool)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public bool ShowAutomaticRecording
        {
            get { return (bool)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public bool CallRecord
        {
            get { return (bool)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        /// <summary>
        /// The reply is unboxed directly to bool?, so a null reply is returned as null.
        /// </summary>
        public bool? DisconnectOnRecordingFail
        {
            // A boxed bool also unboxes into bool?, so the remote side may send either a plain
            // bool or null; a reply of any other type throws InvalidCastException.
            get { return (bool?)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public bool ScreenRecord
        {
            get { return (bool)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public string ChromaKeyProfileFilename
        {
            get { return (string)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public string ChargingNumber
        {
            get { return (string)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public bool Anonymous
        {
            get { return (bool)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        /// <summary>
        /// TimeZoneInfo is a reference type, so a null reply comes back as null instead of
        /// throwing.
        /// </summary>
        public TimeZoneInfo TimeZone
        {
            get { return (TimeZoneInfo)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public bool UseRefer
        {
            get { return (bool)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public bool AutoAnswer
        {
            get { return (bool)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public string AutoAnswerTonePath
        {
            get { return (string)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public int AutoAnswerDelay
        {
            get { return (int)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        /// <summary>
        /// ControlCancel through MinimumProbabilityEndingSession all unbox to double, so each needs
        /// a boxed double reply; a whole-number value sent as a boxed int would throw.
        /// </summary>
        public double ControlCancel
        {
            get { return (double)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public double ControlLoad
        {
            get { return (double)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public double CurrentSuccessRateWeight
        {
            get { return (double)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public double LoadingFactorAccelerator
        {
            get { return (double)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public double LoadingFactorDecelerator
        {
            get { return (double)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public double MinimumProbabilityConnectingSession
        {
            get { return (double)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public double MinimumProbabilityEndingSession
        {
            get { return (double)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public int OutboundAccelerationControl
        {
            get { return (int)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        /// <summary>
        /// Unboxing to short needs a boxed short. A boxed int 2 throws InvalidCastException even
        /// though 2 fits in a short, and null throws NullReferenceException.
        /// </summary>
        public short MinConnectingPredictiveSessionsPerAgent
        {
            get { return (short)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public short MaxConnectingPredictiveSessionsPerAgent
        {
            get { return (short)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public bool AllAgentsReceiveWrapUp
        {
            get { return (bool)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public int ServicePriority
        {
            get { return (int)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public int SiteThreshold
        {
            get { return (int)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        /// <summary>
        /// A null reply passes the TimeWindow cast only if TimeWindow is a reference type; if it is
        /// a value type, null throws.
        /// </summary>
        public TimeWindow ServiceLevelTimeWindow
        {
            get { return (TimeWindow)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public ServiceLevelFormula ServiceLevelFormula
        {
            get { return (ServiceLevelFormula)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public int AdjustmentRate
        {
            get { return (int)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        /// <summary>
        /// AgentIdleTime through SessionPriority are separate int values, each fetched by its own
        /// request under its own name.
        /// </summary>
        public int AgentIdleTime
        {
            get { return (int)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public int AgentSite
        {
            get { return (int)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public int AgentSkills
        {
            get { return (int)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public int SessionSite
        {
            get { return (int)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public int TimeInQueue
        {
            get { return (int)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public int SessionSkills
        {
            get { return (int)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public int SessionPriority
        {
            get { return (int)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        /// <summary>
        /// The reply must already be a ServiceSchedulePriorityContactsOrder (or a value the runtime
        /// accepts as one); no conversion is done here.
        /// </summary>
        public ServiceSchedulePriorityContactsOrder ScheduledPriorityContactsOrder
        {
            get { return (ServiceSchedulePriorityContactsOrder)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public ServiceTopPriorityContactsOrder TopPriorityContactsOrder
        {
            get { return (ServiceTopPriorityContactsOrder)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public int RecordScreenPercentage
        {
            get { return (int)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public bool UseHomeTab
        {
            get { return (bool)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public bool NotReadyOnInactivity
        {
            get { return (bool)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public int NotReadyOnInactivityMinimumInteractionTime
        {
            get { return (int)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public bool DefensiveIVR
        {
            get { return (bool)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public bool IVRChannels
        {
            get { return (bool)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        /// <summary>
        /// Read on its own request, separately from IVRChannels, so the two values can come from
        /// different moments.
        /// </summary>
        public int IVRChannelsMax
        {
            get { return (int)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public bool UseReadyAgents
        {
            get { return (bool)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public int StatisticsServiceIDSource
        {
            get { return (int)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        /// <summary>
        /// The name sent, MessageDataList, is both the property name and its type's name minus the
        /// leading I; null passes through the interface cast.
        /// </summary>
        public IMessageDataList MessageDataList
        {
            get { return (IMessageDataList)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public int DefaultListID
        {
            get { return (int)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public bool ShuffleContacts
        {
            get { return (bool)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public bool EnableRoutingScripts
        {
            get { return (bool)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }
        
        /// <summary>
        /// DNISDataList and ServiceDNISList are different names, so they reach the remote side as
        /// separate requests and need not return the same list.
        /// </summary>
        public ArrayList DNISDataList
        {
            get { return (ArrayList)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        /// <summary>
        /// The ten MovePrivateShelvesToPublic and MovePublicShelfToQueue getters differ only in the
        /// name sent, and each unboxes its own reply to int.
        /// </summary>
        public int MovePrivateShelvesToPublicAudioVideo
        {
            get { return (int)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public int MovePrivateShelvesToPublicIM
        {
            get { return (int)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public int MovePrivateShelvesToPublicEmail
        {
            get { return (int)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public int MovePrivateShelvesToPublicSocialMedia
        {
            get { return (int)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public int MovePrivateShelvesToPublicData
        {
            get { return (int)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public int MovePublicShelfToQueueAudioVideo
        {
            get { return (int)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public int MovePublicShelfToQueueIM
        {
            get { return (int)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public int MovePublicShelfToQueueEmail
        {
            get { return (int)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public int MovePublicShelfToQueueSocialMedia
        {
            get { return (int)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public int MovePublicShelfToQueueData
        {
            get { return (int)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public bool UseServiceScheduleForOutboundTsl
        {
            get { return (bool)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }
        
        public bool StopRecordingOnTransferOut
        {
            get { return (bool)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }        
        
        /// <summary>
        /// The property and its type share the name ValidateAgentScript; the name sent is the
        /// property's, taken from the accessor get_ValidateAgentScript.
        /// </summary>
        public ValidateAgentScript ValidateAgentScript
        {
            get { return (ValidateAgentScript)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public bool HasExtendedWrapup
        {
            get { return (bool)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public int MaxExtendedWrapupTime
        {
            get { return (int)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        public int DefaultExtendedWrapupTime
        {
            get { return (int)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }

        /// <summary>
        /// Like the other getters that call GetProperty, each read costs one synchronous request,
        /// and the result is not stored.
        /// </summary>
        public bool WrapupNotConnected
        {
            get { return (bool)GetProperty(MethodBase.GetCurrentMethod().Name); }
        }
    }
}
