/*
 * Carries the payload of each agent-session transition as objects filled once by their
 * constructors and then read through getters. AgentSessionStateChangedEventValue holds what all
 * transitions share: the agent session, the event, the new state, the allowed actions, the agent
 * site, and the transition time, which it stores in the inherited UTCOperationDate. Every subclass
 * adds the fields of one kind of transition. The ToString overrides chain: a subclass writes an
 * "-> AGENTSESSION ( Kind | State )" prefix with its own fields, then appends the base text, which
 * in turn appends CommonEventValue's text. Only AgentSession and InteractionLeg have public
 * setters; everything else is fixed at construction.
 */
using System;
using Dortarix.Tools;



namespace Dortarix.QuareVex.General.Serialization.EventValues
{


    /// <summary>Class that defines all possible values published in a agentSessionStateChanged</summary>
    [Serializable()]
    public class AgentSessionStateChangedEventValue : CommonEventValue, IAgentSessionStateChangedEventValue
    {
        /// <summary>
        /// The leading underscore keeps the name clear of the C# keyword event, and because the
        /// constructor parameter has the same name, the assignment needs the this qualifier.
        /// </summary>
        private readonly AgentSessionEvent _event;
        private readonly int agentSiteID;
        private readonly IAgentSessionCanDo canDo;
        private readonly AgentSessionState state;

        /// <summary>
        /// No argument is checked here. A null agentSession is accepted and only fails later, when
        /// ToString reads AgentSessionID.
        /// </summary>
        public AgentSessionStateChangedEventValue(IAgentSession agentSession, AgentSessionEvent _event, AgentSessionState state, DateTime stateDate, IAgentSessionCanDo canDo, int agentSiteID)
        {
            AgentSession = agentSession;
            this._event = _event;
            this.state = state;
            this.canDo = canDo;
            // The transition time is kept in the inherited UTCOperationDate rather than in a field
            // of this class, so readers find it through the member common to every event value
            // deriving from CommonEventValue.
            this.UTCOperationDate = stateDate;
            this.agentSiteID = agentSiteID;
        }

        /// <summary>
        /// Unlike the other members, this has a public setter, so the session reference can be
        /// replaced after construction. ToString reads AgentSessionID from it and throws
        /// NullReferenceException if it is null.
        /// </summary>
        public IAgentSession AgentSession { get; set; }
        public AgentSessionEvent Event => _event;
        public AgentSessionState State => state;

        public IAgentSessionCanDo CanDo => canDo;

        public int AgentSiteID => agentSiteID;

        public override string ToString()
        {
            // The leading ", AS:" follows the prefix that derived overrides write before calling
            // this one. For example, a wrap-up timeout for session 12 on site 3 with last leg 5
            // reads "-> AGENTSESSION ( WrapupTimeout | <State> ) LastIL:5 , AS:12, Event:<Event>,
            // State:<State>, ASITE:3 " followed by CommonEventValue's text.
            return ", AS:" + AgentSession.AgentSessionID + ", Event:" + Event + ", State:" + State + ", ASITE:" + AgentSiteID +  " " + base.ToString();
        }
    }

    /// <summary>
    /// Value for an agent session being created. Besides the shared fields, it carries the service
    /// and script settings, the auto-answer options, the home-tab flag and the agent-script
    /// validation mode that go with the new session.
    /// </summary>
    [Serializable()]
    public class AgentSessionCreateEventValue : AgentSessionStateChangedEventValue, IAgentSessionCreateEventValue
    {
        /// <summary>
        /// Eighteen positional parameters, several sharing a type (bool, int or string), so
        /// swapping two of them still compiles; chromaKeyProfileFilename and autoAnswerTonePath,
        /// for example, are both strings. Note that agentSiteID sits in the middle here but is
        /// passed last to the base.
        /// </summary>
        public AgentSessionCreateEventValue(IAgentSession agentSession, AgentSessionEvent _event, AgentSessionState state, DateTime stateDate, IAgentSessionCanDo canDo, bool openServiceScriptOnDeliver, int serviceID, string serviceName, string scriptUrl, bool showEmails, int agentSiteID, string chromaKeyProfileFilename, bool autoAnswer, string autoAnswerTonePath, int autoAnswerDelay, bool useHomeTab, int businessOutcome, ValidateAgentScript validateAgentScript) : base (agentSession, _event, state, stateDate, canDo, agentSiteID)
        {
            // The openServiceScriptOnDeliver argument is stored under SendServiceOnAlerting.
            // OpenServiceScriptOnDeliver reads this same value back, so the two names always
            // agree.
            SendServiceOnAlerting = openServiceScriptOnDeliver;
            ServiceID = serviceID;
            ServiceName = serviceName;
            ScriptUrl = scriptUrl;
            ShowEmails = showEmails;
            ChromaKeyProfileFilename = chromaKeyProfileFilename;
            AutoAnswer = autoAnswer;
            AutoAnswerDelay = autoAnswerDelay;
            AutoAnswerTonePath = autoAnswerTonePath;
            UseHomeTab = useHomeTab;
            BusinessOutcome = businessOutcome;
            ValidateAgentScript = validateAgentScript;
        }

        /// <summary>
        /// Session and Agent are not stored. Each read goes through the current AgentSession, so
        /// they follow any later replacement of AgentSession and throw if it is null.
        /// </summary>
        public ISession Session => AgentSession.Session;
        public IAgent Agent => AgentSession.Agent;
        public bool SendServiceOnAlerting { get; private set; }
        /// <summary>
        /// Alias of SendServiceOnAlerting; this is the name the log text prints.
        /// </summary>
        public bool OpenServiceScriptOnDeliver => SendServiceOnAlerting;
        public int ServiceID { get; private set; }
        public string ServiceName { get; private set; }
        public string ScriptUrl { get; private set; }
        public bool ShowEmails { get; private set; }
        public string ChromaKeyProfileFilename { get; private set; }
        public bool AutoAnswer { get; private set; }
        public string AutoAnswerTonePath { get; private set; }
        public int AutoAnswerDelay { get; private set; }
        public bool UseHomeTab { get; private set; }
        public int BusinessOutcome { get; private set; }

        public ValidateAgentScript ValidateAgentScript { get; private set; }

        public override string ToString()
        {
            // A null ScriptUrl prints as "NULL", while other null strings such as
            // ChromaKeyProfileFilename simply add nothing. ServiceID, ServiceName and
            // BusinessOutcome are carried but not written here. Session.SessionID and
            // Agent.AgentID are dereferenced, so both must be non-null.
            return "-> AGENTSESSION ( Create | " + State + " ) AS:" + AgentSession.AgentSessionID + " S:" + Session.SessionID + " A:" + Agent.AgentID + " OpenServiceScriptOnDeliver:" + OpenServiceScriptOnDeliver + " ServiceScriptURL:" + (ScriptUrl ?? "NULL") + " ShowEmails:" + ShowEmails + ", ChromaKeyProfile:" + ChromaKeyProfileFilename + ", AutoAnswer:" + AutoAnswer + ", AutoAnswerTonePath:" + AutoAnswerTonePath + ", AutoAnswerDelay:" + AutoAnswerDelay + ", UseHomeTab:" + UseHomeTab + ", ValidateAgentScript:" + ValidateAgentScript + " " + base.ToString();
        }
    }

    /// <summary>
    /// Value for an interaction leg being added to the agent session, with that leg's contact,
    /// reason, call site, service and business outcome.
    /// </summary>
    [Serializable()]
    public class AgentSessionAddInteractionEventValue : AgentSessionStateChangedEventValue, IAgentSessionAddInteractionEventValue
    {
        private readonly int callSiteID;
        private readonly string contact;
        private readonly AgentSessionEventReason reason;
        private readonly IService service;
        /// <summary>
        /// This is the call's operation time, passed in as utcCallOperationDate. It is separate
        /// from stateDate, which goes into the inherited UTCOperationDate.
        /// </summary>
        private readonly DateTime utcCallOperationDate;
        private readonly int businessOutcome;
        public AgentSessionAddInteractionEventValue(IAgentSession agentSession, AgentSessionEvent _event, AgentSessionState state, IInteractionLeg interactionLeg, string contact, AgentSessionEventReason reason, DateTime stateDate, IAgentSessionCanDo canDo, DateTime utcCallOperationDate, int agentSiteID, int callSiteID, IService service, int businessOutcome) : base(agentSession, _event, state, stateDate, canDo, agentSiteID)
        {
            InteractionLeg = interactionLeg;
            this.contact = contact;
            this.reason = reason;
            this.utcCallOperationDate = utcCallOperationDate;
            this.callSiteID = callSiteID;
            this.service = service;
            this.businessOutcome = businessOutcome;
        }

        /// <summary>
        /// Settable after construction, unlike the other fields. ToString dereferences it for
        /// InteractionID and InteractionLegID, so it must be non-null by then.
        /// </summary>
        public IInteractionLeg InteractionLeg { get; set; }
        public string Contact => contact;
        public AgentSessionEventReason Reason => reason;
        /// <summary>
        /// The call's site, kept apart from the inherited AgentSiteID. ToString prints it as CSITE,
        /// and the base text prints ASITE after it.
        /// </summary>
        public int CallSiteID => callSiteID;
        public IService Service => service;
        public int BusinessOutcome => businessOutcome;
        public DateTime UTCCallOperationDate => utcCallOperationDate;

        public override string ToString()
        {
            // A null service prints "SR:-1" rather than throwing, while service 40 prints "SR:40".
            // A null Contact adds nothing to the text.
            return "-> AGENTSESSION ( AddInteraction | " + State + " ) I:" + InteractionLeg.InteractionID + " IL:" + InteractionLeg.InteractionLegID + " Contact:" + Contact + " Reason:" + Reason + " CSITE:" + CallSiteID + " SR:" + ((service) != null ? service.ServiceID : -1) + " " + base.ToString();
        }
    }

    /// <summary>
    /// Value for an interaction leg leaving the agent session. It carries the outcome reason,
    /// whether this was the agent's final segment, and the wrap-up settings that follow.
    /// </summary>
    [Serializable()]
    public class AgentSessionRemoveInteractionEventValue : AgentSessionStateChangedEventValue, IAgentSessionRemoveInteractionEventValue
    {
        private readonly int callSiteID;
        private readonly string contact;
        private readonly bool finalAgentSegment;
        private readonly bool onDemandWrapup;
        private readonly int wrapupTimeout;
        private readonly OutcomeReasons outcomeReasonID;
        private readonly AgentSessionEventReason reason;
        private readonly DateTime utcCallOperationDate;
        /// <summary>
        /// Fifteen positional parameters with bool, int and DateTime repeated. Swapping stateDate
        /// and utcCallOperationDate, or any of agentSiteID, callSiteID and wrapupTimeout, compiles
        /// without error.
        /// </summary>
        public AgentSessionRemoveInteractionEventValue(IAgentSession agentSession, AgentSessionEvent _event, AgentSessionState state, IInteractionLeg interactionLeg, string contact, AgentSessionEventReason reason, bool finalAgentSegment, DateTime stateDate, IAgentSessionCanDo canDo, DateTime utcCallOperationDate, OutcomeReasons outcomeReasonID, bool onDemandWrapup, int wrapupTimeout, int agentSiteID, int callSiteID) : base(agentSession, _event, state, stateDate, canDo, agentSiteID)
        {
            InteractionLeg = interactionLeg;
            this.contact = contact;
            this.reason = reason;
            this.finalAgentSegment = finalAgentSegment;
            this.utcCallOperationDate = utcCallOperationDate;
            this.outcomeReasonID = outcomeReasonID;
            this.onDemandWrapup = onDemandWrapup;
            this.wrapupTimeout = wrapupTimeout;
            this.callSiteID = callSiteID;
        }

        public IInteractionLeg InteractionLeg { get; set; }
        public string Contact => contact;
        public AgentSessionEventReason Reason => reason;
        public bool FinalAgentSegment => finalAgentSegment;
        public int CallSiteID => callSiteID;
        public DateTime UTCCallOperationDate => utcCallOperationDate;
        public OutcomeReasons OutcomeReasonID => outcomeReasonID;
        public bool OnDemandWrapup => onDemandWrapup;
        public int WrapupTimeout => wrapupTimeout;

        public override string ToString()
        {
            // FinalAgentSegment, WrapupTimeout and CallSiteID are carried but left out of this
            // text. InteractionLeg must be non-null.
            return "-> AGENTSESSION ( RemoveInteraction | " + State + " ) I:" + InteractionLeg.InteractionID + " IL:" + InteractionLeg.InteractionLegID + " Contact:" + Contact + " Reason:" + Reason + " OutcomeReason:" + OutcomeReasonID + " OnDemandWrapup:" + OnDemandWrapup + " " + base.ToString();
        }
    }

    /// <summary>
    /// Value for an interaction becoming connected to the agent. It carries the script URL to use
    /// and the not-ready-on-inactivity settings.
    /// </summary>
    [Serializable()]
    public class AgentSessionInteractionConnectedEventValue : AgentSessionStateChangedEventValue, IAgentSessionInteractionConnectedEventValue
    {
        public AgentSessionInteractionConnectedEventValue(IAgentSession agentSession, AgentSessionEvent _event, AgentSessionState state, IInteractionLeg interactionLeg, string contact, DateTime stateDate, IAgentSessionCanDo canDo, int agentSiteID, int callSiteID, IService service, string scriptUrl, bool notReadyOnInactivity, int notReadyOnInactivityMinimumInteractionTime) : base(agentSession, _event, state, stateDate, canDo, agentSiteID)
        {
            InteractionLeg = interactionLeg;
            Contact = contact;
            CallSiteID = callSiteID;
            Service = service;
            ScriptURL = scriptUrl;
            NotReadyOnInactivity = notReadyOnInactivity;
            NotReadyOnInactivityMinimumInteractionTime = notReadyOnInactivityMinimumInteractionTime;
        }

        /// <summary>
        /// Settable like the InteractionLeg of the add and remove values.
        /// </summary>
        public IInteractionLeg InteractionLeg { get; set; }

        public string Contact { get; private set; }

        public int CallSiteID { get; private set; }

        public  IService Service { get; private set; }
        public string ScriptURL { get; private set; }

        public bool NotReadyOnInactivity { get; private set; }

        public int NotReadyOnInactivityMinimumInteractionTime { get; private set; }

        public override string ToString() 
        {
            // A null Service gives "SR:-1" and a null ScriptURL an empty segment. Only a null
            // InteractionLeg here, or a null AgentSession in the base text, makes this throw.
            return "-> AGENTSESSION ( InteractionConnected | " + State + " )  I:" + InteractionLeg.InteractionID + " IL:" + InteractionLeg.InteractionLegID + " Contact:" + Contact + " SR:" + ((Service) != null ? Service.ServiceID : -1) + " ScriptURL:" + ((ScriptURL) ?? string.Empty) + " NotReadyOnInactivity:" + NotReadyOnInactivity + " NotReadyOnInactivityMinimumInteractionTime:" + NotReadyOnInactivityMinimumInteractionTime + " " + base.ToString();
        }
    }

    /// <summary>
    /// Value for wrap-up time running out, naming the last interaction leg handled.
    /// </summary>
    [Serializable()]
    public class AgentSessionWrapupTimeoutEventValue : AgentSessionStateChangedEventValue, IAgentSessionWrapupTimeoutEventValue
    {
        private readonly int lastInteractionLegID;
        public AgentSessionWrapupTimeoutEventValue(IAgentSession agentSession, AgentSessionEvent _event, AgentSessionState state, DateTime stateDate, int lastInteractionLegID, IAgentSessionCanDo canDo, int agentSiteID) : base (agentSession, _event, state, stateDate, canDo, agentSiteID) 
        {
            this.lastInteractionLegID = lastInteractionLegID;
        }

        public int LastInteractionLegID => lastInteractionLegID;

        public override string ToString()
        {
            return "-> AGENTSESSION ( WrapupTimeout | " + State + " )  LastIL:" + LastInteractionLegID + " " + base.ToString();
        }
    }
    /// <summary>
    /// Adds nothing beyond the shared fields; only the class and the label in ToString tell it
    /// apart from the cancel-waiting value.
    /// </summary>
    [Serializable()]
    public class AgentSessionPreviewTimeoutEventValue : AgentSessionStateChangedEventValue, IAgentSessionPreviewTimeoutEventValue
    {
        public AgentSessionPreviewTimeoutEventValue(IAgentSession agentSession, AgentSessionEvent _event, AgentSessionState state, DateTime stateDate, IAgentSessionCanDo canDo, int agentSiteID) : base (agentSession, _event, state, stateDate, canDo, agentSiteID) { }

        public override string ToString()
        {
            return "-> AGENTSESSION ( PreviewTimeout | " + State + " ) " + base.ToString();
        }
    }

    /// <summary>
    /// Value for the agent session ending, recording both the last interaction leg and the state
    /// held before.
    /// </summary>
    [Serializable()]
    public class AgentSessionTerminateEventValue : AgentSessionStateChangedEventValue, IAgentSessionTerminateEventValue
    {
        private readonly int lastInteractionLegID;
        /// <summary>
        /// Together with the inherited State, this gives both sides of the final transition in one
        /// record.
        /// </summary>
        private readonly AgentSessionState previousState;
        public AgentSessionTerminateEventValue (IAgentSession agentSession, AgentSessionEvent _event, AgentSessionState state, DateTime stateDate, int lastInteractionLegID, AgentSessionState previousState, IAgentSessionCanDo canDo, int agentSiteID) : base (agentSession, _event, state, stateDate, canDo, agentSiteID)
        {
            this.lastInteractionLegID = lastInteractionLegID;
            this.previousState = previousState;
        }

        public int LastInteractionLegID => lastInteractionLegID;
        public AgentSessionState PreviousState => previousState;

        public override string ToString()
        {
            return "-> AGENTSESSION ( Terminate | " + State + " ) LastIL:" + LastInteractionLegID + " PreviousState:" + PreviousState + " " + base.ToString();
        }
    }

    /// <summary>
    /// Value for a new interaction starting on the agent session. The service may be null, in which
    /// case it prints as SR:-1.
    /// </summary>
    [Serializable()]
    public class AgentSessionStartInteractionEventValue : AgentSessionStateChangedEventValue, IAgentSessionStartInteractionEventValue
    {
        private readonly int lastInteractionLegID;
        private readonly IService service;
        public AgentSessionStartInteractionEventValue(IAgentSession agentSession, AgentSessionEvent _event, AgentSessionState state, DateTime stateDate, int lastInteractionLegID, IAgentSessionCanDo canDo, int agentSiteID, IService service) : base(agentSession, _event, state, stateDate, canDo, agentSiteID)
        {
            this.lastInteractionLegID = lastInteractionLegID;
            this.service = service;
        }

        public int LastInteractionLegID => lastInteractionLegID;
        public IService Service => service;

        public override string ToString()
        {
            return "-> AGENTSESSION ( StartInteraction | " + State + " ) LastIL:" + LastInteractionLegID + " SR:" + ((service != null) ? service.ServiceID : -1) + " " + base.ToString();
        }
    }

    /// <summary>
    /// Like the preview-timeout value, it has no fields of its own.
    /// </summary>
    [Serializable()]
    public class AgentSessionCancelWaitingEventValue : AgentSessionStateChangedEventValue, IAgentSessionCancelWaitingEventValue
    {
        public AgentSessionCancelWaitingEventValue (IAgentSession agentSession, AgentSessionEvent _event, AgentSessionState state, DateTime stateDate, IAgentSessionCanDo canDo, int agentSiteID) : base(agentSession, _event, state, stateDate, canDo, agentSiteID) { }
        public override string ToString()
        {
            return "-> AGENTSESSION ( CancelWaiting | " + State + " )" + base.ToString();
        }
    }

    /// <summary>
    /// Value for wrap-up ending, naming the last interaction leg.
    /// </summary>
    [Serializable()]
    public class AgentSessionEndWrapupEventValue : AgentSessionStateChangedEventValue, IAgentSessionEndWrapupEventValue
    {
        private readonly int lastInteractionLegID;
        public AgentSessionEndWrapupEventValue(IAgentSession agentSession, AgentSessionEvent _event, AgentSessionState state, DateTime stateDate, int lastInteractionLegID, IAgentSessionCanDo canDo, int agentSiteID) : base(agentSession, _event, state, stateDate, canDo, agentSiteID)
        {
            this.lastInteractionLegID = lastInteractionLegID;
        }

        public int LastInteractionLegID => lastInteractionLegID;

        public override string ToString()
        {
            return "-> AGENTSESSION ( EndWrapup | " + State + " ) LastIL:" + LastInteractionLegID + " " + base.ToString();
        }
    }
}
