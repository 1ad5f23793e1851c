namespace Dortarix.QuareVex.General {
    
    
    /// <summary>
    /// Interface of the agent session
    /// </summary>
    public interface IAgentSession {
        
        /// <summary>
        /// The identifier of the agent session
        /// </summary>
        int AgentSessionID {
            get;
        }
        
        /// <summary>
        /// Session that owns the agent session
        /// </summary>
        ISession Session {
            get;
        }
        
        /// <summary>
        /// The service related to the agent session
        /// </summary>
        IService Service {
            get;
            // This is the only settable session reference, and
            // IAgentSessionCanDo.CanDoAssignService is the matching permission check.
            set;
        }
        
        /// <summary>
        /// Indicates which agent is associated with the agent session
        /// </summary>
        IAgent Agent {
            get;
        }
        
        /// <summary>
        /// Indicates the state of the agent session
        /// </summary>
        AgentSessionState State {
            get;
        }
        
        /// <summary>
        /// Collection of interactions belonging to the agent session
        /// </summary>
        IInteractionLegList InteractionLegs {
            get;
        }
        
        /// <summary>
        /// Collection of addresses owned by the agent
        /// </summary>
        IContactAddressList Addresses {
            get;
        }
        
        /// <summary>
        /// Current call associated with the agent session. It will be null if the call was not found.
        /// </summary>
        ICall Call {
            // Per the summary, this is null when no call is found, so callers must null-check
            // before use.
            get;
        }
        
        /// <summary>
        /// This is obsolete, and the message points to OpenServiceScriptOnDeliver. The
        /// ObsoleteAttribute carries no error flag, so implementations must still provide it.
        /// </summary>
        [System.ObsoleteAttribute("This property is deprecated. Use the \'OpenServiceScriptOnDeliver\' instead.")]
        bool SendServiceOnAlerting {
            get;
        }
        
        /// <summary>
        /// This replaces SendServiceOnAlerting. Both stay on the interface, so readers of either
        /// property compile.
        /// </summary>
        bool OpenServiceScriptOnDeliver {
            get;
        }
        
        /// <summary>
        /// Collection of operations that the agent is allowed to perform at the moment
        /// </summary>
        IAgentSessionCanDo CanDoOperations {
            // This is the live set of operations allowed now. Each state-changed event also
            // carries a CanDo value of the same type.
            get;
        }
        
        /// <summary>
        /// This is the script URL for the session. The assign-service and create events carry their
        /// own ScriptUrl copies, and the connected event calls it ScriptURL.
        /// </summary>
        string ScriptUrl {
            get;
        }
        
        /// <summary>
        /// Method to manually dial out a call
        /// </summary>
        /// <param name="cb">Delegate method the result will be passed to once the operation has finished</param>
        /// <param name="state">Object containing application specific information</param>
        /// <param name="sipData">User data, content of the SIP message User-To-User header</param>
        /// <param name="toAddress">USer-provided destination address</param>
        /// <param name="mediaType">Media type of the call (e.g. voice, video, email, etc.)</param>
        /// <param name="service">Service the call will be associated</param>
        /// <param name="outgoingAddress">Address of the agent. If empty the default agent address will be used</param>
        void Dial(Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler cb, object state, string sipData, string toAddress, Dortarix.QuareVex.General.InteractionMediaType mediaType, Dortarix.QuareVex.General.IService service, string outgoingAddress);
        
        /// <summary>
        /// Method to manually dial out a call (associating just the QuareVex service to the outgoing call)
        /// </summary>
        /// <param name="cb">Delegate method the result will be passed to once the operation has finished</param>
        /// <param name="state">Object containing application specific information</param>
        /// <param name="sipData">User data, content of the SIP message User-To-User header</param>
        /// <param name="toAddress">User-provided destination address</param>
        /// <param name="mediaType">Media type of the call (e.g. voice, video, email, etc.)</param>
        void Dial(Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler cb, object state, string sipData, string toAddress, Dortarix.QuareVex.General.InteractionMediaType mediaType);
        
        /// <summary>
        /// Method used by the agent to reschedule an email interaction for a later time
        /// </summary>
        /// <param name="cb">Delegate method the result will be passed to once the operation has finished</param>
        /// <param name="state">Object containing application specific information</param>
        void Reschedule(Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler cb, object state, Dortarix.QuareVex.General.Serialization.Args.AgentSessionRescheduleArgs args);
        
        /// <summary>
        /// Method used by the agent to reschedule an email interaction for a later time
        /// </summary>
        /// <param name="cb">Delegate method the result will be passed to once the operation has finished</param>
        /// <param name="state">Object containing application specific information</param>
        /// <param name="address">Address to be rescheduled</param>
        /// <param name="rescheduleDate">Future DateTime when the address will be rescheduled</param>
        /// <param name="preferredAgent">Preferred agent to handle the address when the moment to reschedule it comes</param>
        [System.ObsoleteAttribute("This method is deprecated, please use Reschedule(RemoteCallBackHandler, object, Aga" +
            "ntSessionRescheduleArgs) instead.")]
        void Reschedule(Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler cb, object state, string address, System.DateTime rescheduleDate, Dortarix.QuareVex.General.IAgent preferredAgent);
        
        /// <summary>
        /// Method used by the agent to reschedule an interaction for a later time
        /// </summary>
        /// <param name="cb">Delegate method the result will be passed to once the operation has finished</param>
        /// <param name="state">Object containing application specific information</param>
        /// <param name="address">Address to be rescheduled</param>
        /// <param name="addressTypeID">Address type</param>
        /// <param name="rescheduleDate">Future DateTime when the address will be rescheduled</param>
        /// <param name="preferredAgent">Preferred agent to handle the address when the moment to reschedule it comes</param>
        [System.ObsoleteAttribute("This method is deprecated, please use Reschedule(RemoteCallBackHandler, object, Aga" +
            "ntSessionRescheduleArgs) instead.")]
        void Reschedule(Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler cb, object state, string address, int addressTypeID, System.DateTime rescheduleDate, Dortarix.QuareVex.General.IAgent prefferedAgent);
        
        /// <summary>
        /// Method used by the agent to reschedule an interaction for a later time
        /// </summary>
        /// <param name="cb">Delegate method the result will be passed to once the operation has finished</param>
        /// <param name="state">Object containing application specific information</param>
        /// <param name="address">Address to be rescheduled</param>
        /// <param name="addressTypeID">Address type</param>
        /// <param name="rescheduleDate">Future DateTime when the address will be rescheduled</param>
        /// <param name="preferredAgent">Preferred agent to handle the address when the moment to reschedule it comes</param>
        /// <param name="topPriority">Rescheduled have the ability to set the address with the maximum priority, or default priority, by using this flag</param>
        [System.ObsoleteAttribute("This method is deprecated, please use Reschedule(RemoteCallBackHandler, object, Aga" +
            "ntSessionRescheduleArgs) instead.")]
        void Reschedule(Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler cb, object state, string address, int addressTypeID, System.DateTime rescheduleDate, Dortarix.QuareVex.General.IAgent prefferedAgent, bool topPriority);
        
        /// <summary>
        /// Method used by the agent to reschedule an interaction for a later time, find the address on the call associated to the agent session and replace it.
        /// </summary>
        /// <param name="cb">Delegate method the result will be passed to once the operation has finished</param>
        /// <param name="state">Object containing application specific information</param>
        /// <param name="address">Address to be rescheduled</param>
        /// <param name="addressTypeID">Address type</param>
        /// <param name="rescheduleDate">Future DateTime when the address will be rescheduled</param>
        /// <param name="preferredAgent">Preferred agent to handle the address when the moment to reschedule it comes</param>
        /// <param name="topPriority">Rescheduled have the ability to set the address with the maximum priority, or default priority, by using this flag</param>
        /// <param name="replaceCurrentAddress">When True, will replace the address with reasonreceived. When false, the new address will be add to the addressList</param>
        [System.ObsoleteAttribute("This method is deprecated, please use Reschedule(RemoteCallBackHandler, object, Aga" +
            "ntSessionRescheduleArgs) instead.")]
        void Reschedule(Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler cb, object state, string address, int addressTypeID, System.DateTime rescheduleDate, Dortarix.QuareVex.General.IAgent prefferedAgent, bool topPriority, bool replaceCurrentAddress);
        
        /// <summary>
        /// Method used by the agent to discard an interaction
        /// </summary>
        /// <param name="cb">Delegate method the result will be passed to once the operation has finished</param>
        /// <param name="state">Object containing application specific information</param>
        void Discard(Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler cb, object state);
        
        /// <summary>
        /// Method used by the agent to discard an interaction, and also, to mark its contact as not contacted
        /// </summary>
        /// <param name="cb">Delegate method the result will be passed to once the operation has finished</param>
        /// <param name="state">Object containing application specific information</param>
        /// <param name="discardContact">Associated contact will be updated to not contacted</param>
        void Discard(Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler cb, object state, bool discardContact);
        
        /// <summary>
        /// Method used to mark the agent as ready to receive new interactions
        /// </summary>
        /// <param name="cb">Delegate method the result will be passed to once the operation has finished</param>
        /// <param name="state">Object containing application specific information</param>
        void EndWrapup(Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler cb, object state);
        
        /// <summary>
        /// Method used to terminate the extesion
        /// </summary>
        /// <param name="cb">Delegate method the result will be passed to once the operation has finished</param>
        /// <param name="state">Object containing application specific information</param>
        void Terminate(Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler cb, object state);

        /// <summary>
        /// Method used to terminate the extesion
        /// </summary>
        /// <param name="cb">Delegate method the result will be passed to once the operation has finished</param>
        /// <param name="state">Object containing application specific information</param>
        /// <param name="terminateWhenReady">Terminate the agent session when back to ready state</param>
        void Terminate(Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler cb, object state, bool terminateWhenReady);
        
        /// <summary>
        /// Method used by the agent to create a new email
        /// </summary>
        /// <param name="cb">Delegate method the result will be passed to once the operation has finished</param>
        /// <param name="state">Object containing application specific information</param>
        /// <param name="to">Target email addresses</param>
        void NewEmail(Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler cb, object state, string to);
        
        /// <summary>
        /// Method used to initiate a consultation call
        /// </summary>
        /// <param name="cb">Delegate method the result will be passed to once the operation has finished</param>
        /// <param name="state">Object containing application specific information</param>
        /// <param name="toAddress">The address to send the consult call</param>
        /// <param name="sipData">User data to insert into the SIP messages</param>
        /// <param name="requestedMediaType">The type of consult that is requested</param>
        /// <param name="outgoingAddress">The local address to be used in the consult call. If empty uses default configured address.</param>
        void Consult(Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler cb, object state, string toAddress, string sipData, Dortarix.QuareVex.General.InteractionMediaType requestedMediaType, string outgoingAddress);
        
        /// <summary>
        /// Method used to transfer the call to another party. Protocol dependent
        /// </summary>
        /// <param name="cb">Delegate method the result will be passed to once the operation has finished</param>
        /// <param name="state">Object containing application specific information</param>
        /// <param name="toAddress">The address to transfer the leg</param>
        /// <param name="sipData">User data to insert into the SIP message. Not supported for email interactions.</param>
        [System.ObsoleteAttribute("This method is deprecated, please use Transfer(RemoteCallBackHandler, object, Tran" +
            "sferInfo) instead.")]
        void Transfer(Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler cb, object state, string toAddress, string sipData);
        
        /// <summary>
        /// Transfers a given interaction
        /// </summary>
        /// <param name="cb">Delegate method the result will be passed to once the operation has finished</param>
        /// <param name="state">Object containing application specific information</param>
        /// <param name="parameters">Object containing transfer parameters</param>
        void Transfer(Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler cb, object state, Dortarix.QuareVex.General.Transfer.TransferInfo parameters);
        
        /// <summary>
        /// Method used to request help from the supervisor. 
        /// </summary>
        /// <param name="cb">Delegate method the result will be passed to once the operation has finished</param>
        /// <param name="state">Object containing application specific information</param>
        /// <param name="sipData">User data to insert into the SIP message.</param>
        /// <param name="requestedMediaType">The type of media to initiate to supervisor.</param>
        void SupervisorHelp(Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler cb, object state, string sipData, Dortarix.QuareVex.General.InteractionMediaType requestedMediaType);
        
        /// <summary>
        /// Method used by the agent to instruct an executable to execute a script
        /// </summary>
        /// <param name="cb">Delegate method the result will be passed to once the operation has finished</param>
        /// <param name="state">Object containing application specific information</param>
        /// <param name="script">Script to execute by executable</param>
        /// <param name="language">Language of the script passed</param>
        void ExecuteScript(Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler cb, object state, string script, string language);
        
        /// <summary>
        /// This is an opaque string context for agent session events. Its format is not fixed by
        /// the interface.
        /// </summary>
        string AgentSessionEventContext {
            get;
        }
        
        /// <summary>
        /// Method used to request a wrapup. This method uses normal wrapup timer (as seided by configuration)
        /// </summary>
        /// <param name="cb">Delegate method the result will be passed to once the operation has finished</param>
        /// <param name="state">Object containing application specific information</param>
        void RequestWrapup(Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler cb, object state);
        
        /// <summary>
        /// Method used to request a wrapup.
        /// </summary>
        /// <param name="cb">Delegate method the result will be passed to once the operation has finished</param>
        /// <param name="state">Object containing application specific information</param>
        /// <param name="wrapupTime">Number of seconds of the wrapup. If null configured default is used.</param>
        void RequestWrapup(Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler cb, object state, System.Nullable<int> wrapupTime);
        
        /// <summary>
        /// Method used by the agent to extend the current wrapup time (seconds).
        /// </summary>
        /// <param name="cb">Delegate method the result will be passed to once the operation has finished</param>
        /// <param name="state">Object containing application specific information</param>
        /// <param name="wrapupTime">Number of seconds of the wrapup</param>
        void ExtendWrapup(Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler cb, object state, int wrapupTime);
        
        /// <summary>
        /// Method used by the agent to start a screen recording
        /// </summary>
        /// <param name="cb">Delegate method the result will be passed to once the operation has finished</param>
        /// <param name="state">Object containing application specific information</param>
        void StartScreenRecording(Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler cb, object state);
        
        /// <summary>
        /// Method used by the agent to stop a screen recording
        /// </summary>
        /// <param name="cb">Delegate method the result will be passed to once the operation has finished</param>
        /// <param name="state">Object containing application specific information</param>
        void StopScreenRecording(Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler cb, object state);
        
        /// <summary>
        /// Method used by the agent to shelve an interaction
        /// </summary>
        /// <param name="cb">Delegate method the result will be passed to once the operation has finished</param>
        /// <param name="state">Object containing application specific information</param>
        /// <param name="parameters">Object containing shelving parameters</param>
        void Shelve(Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler cb, object state, Dortarix.QuareVex.General.Shelf.ShelfInfo parameters);
        
        /// <summary>
        /// Method used to record business outcome information for wrap-up calls.
        /// </summary>
        int BusinessOutcome {
            // This is a settable int, unlike the event values, which expose BusinessOutcome
            // read-only. Callers check CanDoOperations.CanDoBusinessOutcome through
            // IAgentSessionCanDo before setting it.
            get;
            set;
        }
    }
    
    /// <summary>
    /// Interface to access events of agent add interaction
    /// </summary>
    public interface IAgentSessionAddInteractionEventValue : Dortarix.QuareVex.General.IAgentSessionStateChangedEventValue, Dortarix.QuareVex.General.ICommonEventValue {
        
        /// <summary>
        /// Interaction added to the agent session
        /// </summary>
        Dortarix.QuareVex.General.IInteractionLeg InteractionLeg {
            get;
        }
        
        /// <summary>
        /// Identifier of the external contex
        /// </summary>
        string Contact {
            get;
        }
        
        /// <summary>
        /// Reason to make the event raised
        /// </summary>
        Dortarix.QuareVex.General.AgentSessionEventReason Reason {
            get;
        }
        
        /// <summary>
        /// Operation date
        /// </summary>
        System.DateTime UTCCallOperationDate {
            get;
        }
        
        /// <summary>
        /// Call Site ID
        /// </summary>
        int CallSiteID {
            get;
        }
        
        /// <summary>
        /// Service associated to the agent session
        /// </summary>
        Dortarix.QuareVex.General.IService Service {
            get;
        }
        
        /// <summary>
        /// The BO assigned to the call.
        /// This is the latest, most precise (descendant of all the others).
        /// </summary>
        int BusinessOutcome {
            get;
        }
    }
    
    /// <summary>
    /// Interface to access events of agent set service
    /// </summary>
    public interface IAgentSessionAssignServiceEventValue : Dortarix.QuareVex.General.IAgentSessionStateChangedEventValue, Dortarix.QuareVex.General.ICommonEventValue {
        
        /// <summary>
        /// Service Id associated with the send service operation
        /// </summary>
        Dortarix.QuareVex.General.IService Service {
            get;
        }
        
        /// <summary>
        /// Service name associated with the send service operation
        /// </summary>
        string ServiceName {
            get;
        }
        
        /// <summary>
        /// Script url for from the service
        /// </summary>
        string ScriptUrl {
            get;
        }
        
        /// <summary>
        /// The assign-service event names this ChromaFilterProfileFilename, while the create event
        /// calls its field ChromaKeyProfileFilename. The names differ between the two events.
        /// </summary>
        string ChromaFilterProfileFilename {
            get;
        }
    }
    
    /// <summary>
    /// Interface to access events of agent business outcome
    /// </summary>
    public interface IAgentSessionBusinessOutcomeEventValue : Dortarix.QuareVex.General.IAgentSessionStateChangedEventValue, Dortarix.QuareVex.General.ICommonEventValue {
        
        /// <summary>
        /// The agent is exposed here directly, besides AgentSession from the base event interface.
        /// </summary>
        Dortarix.QuareVex.General.IAgent Agent {
            get;
        }
        
        /// <summary>
        /// This is the business outcome after the change. PreviousBusinessOutcome below is the
        /// value it replaced, and both are plain int IDs.
        /// </summary>
        int BusinessOutcome {
            get;
        }
        
        /// <summary>
        /// This is the value before the change. Handlers that compare it with BusinessOutcome see
        /// what the agent altered in one event.
        /// </summary>
        int PreviousBusinessOutcome {
            get;
        }
    }
    
    /// <summary>
    /// Interface to operations available for the agent
    /// </summary>
    public interface IAgentSessionCanDo {
        
        /// <summary>
        /// Method to determine if the agent is allowed to dial an address
        /// </summary>
        bool CanDoDial();
        
        /// <summary>
        /// Method to determine if the agent is allowed to reschedule an address
        /// </summary>
        bool CanDoReschedule();
        
        /// <summary>
        /// Method to determine if the agent is allowed to discard an address
        /// </summary>
        bool CanDoDiscard();
        
        /// <summary>
        /// Method to determine if the agent is allowed to access addresses
        /// </summary>
        bool CanDoAddresses();
        
        /// <summary>
        /// Method to determine if the agent is allowed to terminate the agent session
        /// </summary>
        bool CanDoTerminate();
        
        /// <summary>
        /// Method to determine if the agent is allowed to indicate end of wrap-up
        /// </summary>
        bool CanDoEndWrapUp();
        
        /// <summary>
        /// Method to determine if the agent is allowed to create an email
        /// </summary>
        bool CanDoNewEmail();
        
        /// <summary>
        /// Method to determine if the agent is allowed to make a consultation
        /// </summary>
        bool CanDoConsult();
        
        /// <summary>
        /// Method to determine if the agent is allowed to transfer an interaction
        /// </summary>
        bool CanDoTransfer();
        
        /// <summary>
        /// Method to determine if the agent is allowed to request wrapup
        /// </summary>
        bool CanDoRequestWrapUp();
        
        /// <summary>
        /// Method to determine if the agent is allowed to start a screen recording
        /// </summary>
        bool CanDoStartScreenRecording();
        
        /// <summary>
        /// Method to determine if the agent is allowed to stop a screen recording
        /// </summary>
        bool CanDoStopScreenRecording();
        
        /// <summary>
        /// Method to determine if the agent is allowed to record business outcomes
        /// </summary>
        bool CanDoBusinessOutcome();
        
        /// <summary>
        /// Method to determine if the agent is allowed to assign a service
        /// </summary>
        bool CanDoAssignService();
        
        /// <summary>
        /// Method to determine if the agent is allowed to make a public shelve
        /// </summary>
        bool CanDoPublicShelve();
        
        /// <summary>
        /// Method to determine if the agent is allowed to make a private shelve
        /// </summary>
        bool CanDoPrivateShelve();
        
        /// <summary>
        /// Method to determine if the agent is allowed to extend the wrap-up
        /// </summary>
        bool CanDoExtendWrapUp();
    }
    
    /// <summary>
    /// Interface to access events of agent create session
    /// </summary>
    public interface IAgentSessionCreateEventValue : Dortarix.QuareVex.General.IAgentSessionStateChangedEventValue, Dortarix.QuareVex.General.ICommonEventValue {
        
        /// <summary>
        /// Session that owns the agent session
        /// </summary>
        Dortarix.QuareVex.General.ISession Session {
            get;
        }
        
        /// <summary>
        /// Indicates which agent is associated with the agent session
        /// </summary>
        Dortarix.QuareVex.General.IAgent Agent {
            get;
        }
        
        /// <summary>
        /// This is the same obsolete flag as IAgentSession.SendServiceOnAlerting, repeated on the
        /// create event. It gets a compiler warning only.
        /// </summary>
        [System.ObsoleteAttribute("This property is deprecated. Use the \'OpenServiceScriptOnDeliver\' instead.")]
        bool SendServiceOnAlerting {
            get;
        }
        
        /// <summary>
        /// This is the create event's copy of IAgentSession.OpenServiceScriptOnDeliver.
        /// </summary>
        bool OpenServiceScriptOnDeliver {
            get;
        }
        
        /// <summary>
        /// Service Identifier
        /// </summary>
        int ServiceID {
            get;
        }
        
        /// <summary>
        /// Service Name
        /// </summary>
        string ServiceName {
            get;
        }
        
        /// <summary>
        /// URL of the script to use by the agent
        /// </summary>
        string ScriptUrl {
            get;
        }
        
        /// <summary>
        /// This is a flag taken from session creation. Nothing else in this interface reads it.
        /// </summary>
        bool ShowEmails {
            get;
        }
        
        /// <summary>
        /// See ChromaFilterProfileFilename on the assign-service event. The two events use
        /// different member names.
        /// </summary>
        string ChromaKeyProfileFilename {
            get;
        }
        
        /// <summary>
        /// Is working in auto-answer extension for the agent
        /// </summary>
        bool AutoAnswer {
            get;
        }
        
        /// <summary>
        /// URL of the sound file to be played when answering interaction, say a greeting for the customer
        /// </summary>
        string AutoAnswerTonePath {
            get;
        }
        
        /// <summary>
        /// Delay, in seconds, after agent receives interaction and the tone is played to the customer
        /// </summary>
        int AutoAnswerDelay {
            get;
        }
        
        /// <summary>
        /// Is working in TV Like
        /// </summary>
        bool UseHomeTab {
            get;
        }
        
        /// <summary>
        /// The current Business Outcome for the call.
        /// </summary>
        int BusinessOutcome {
            get;
        }
        
        /// <summary>
        /// ValidateAgentScript is a type declared elsewhere in this namespace. It is exposed as-is
        /// from session creation.
        /// </summary>
        Dortarix.QuareVex.General.ValidateAgentScript ValidateAgentScript {
            get;
        }
    }
    
    /// <summary>
    /// Interface to access events of agent end wrapup
    /// </summary>
    public interface IAgentSessionEndWrapupEventValue : Dortarix.QuareVex.General.IAgentSessionStateChangedEventValue, Dortarix.QuareVex.General.ICommonEventValue {
        
        /// <summary>
        /// This is the identifier of the last interaction leg, repeated on the end-wrapup,
        /// start-interaction, terminate and wrapup-timeout events.
        /// </summary>
        int LastInteractionLegID {
            get;
        }
    }
    
    /// <summary>
    /// This does not derive from IAgentSessionStateChangedEventValue, so it has no State, CanDo or
    /// AgentSiteID. It declares its own AgentSession and Event instead.
    /// </summary>
    public interface IAgentSessionExecuteScriptEventValue {
        
        Dortarix.QuareVex.General.IAgentSession AgentSession {
            get;
        }
        
        Dortarix.QuareVex.General.AgentSessionEvent Event {
            get;
        }
        
        /// <summary>
        /// This is the script text passed to IAgentSession.ExecuteScript. Language below is the
        /// second string of that call.
        /// </summary>
        string Script {
            get;
        }
        
        /// <summary>
        /// Language is a free string, so nothing in the type restricts its values.
        /// </summary>
        string Language {
            get;
        }
    }
    
    /// <summary>
    /// Object containing extended wrapup event value
    /// </summary>
    public interface IAgentSessionExtendedWrapupEventValue : Dortarix.QuareVex.General.IAgentSessionStateChangedEventValue, Dortarix.QuareVex.General.ICommonEventValue {
        
        /// <summary>
        /// Contains the wrapup time (in seconds)
        /// </summary>
        int WrapupTime {
            get;
        }
    }
    
    /// <summary>
    /// This is the connected event. Besides the session state data it carries the leg, contact,
    /// site, service and script URL.
    /// </summary>
    public interface IAgentSessionInteractionConnectedEventValue : Dortarix.QuareVex.General.IAgentSessionStateChangedEventValue, Dortarix.QuareVex.General.ICommonEventValue {
        
        Dortarix.QuareVex.General.IInteractionLeg InteractionLeg {
            get;
        }
        
        /// <summary>
        /// Contact is a string identifier, as in the add and remove interaction events.
        /// </summary>
        string Contact {
            get;
        }
        
        /// <summary>
        /// This site identifier is distinct from AgentSiteID in the base event interface.
        /// </summary>
        int CallSiteID {
            get;
        }
        
        /// <summary>
        /// Service associated to the agent session
        /// </summary>
        Dortarix.QuareVex.General.IService Service {
            get;
        }
        
        /// <summary>
        /// Script associated to service associated to the agent session
        /// </summary>
        string ScriptURL {
            get;
        }
        
        /// <summary>
        /// True if the The agent should be NotReady on inactivity.
        /// </summary>
        bool NotReadyOnInactivity {
            get;
        }
        
        /// <summary>
        /// This is paired with NotReadyOnInactivity above. It is an int, and its unit is not stated
        /// in the interface.
        /// </summary>
        int NotReadyOnInactivityMinimumInteractionTime {
            get;
        }
    }
    
    /// <summary>
    /// List of agent sessions
    /// </summary>
    public interface IAgentSessionList {
        
        /// <summary>
        /// The number of agent sessions in the collection
        /// </summary>
        int Count {
            get;
        }
        
        /// <summary>
        /// Provides index accessor methods
        /// </summary>
        Dortarix.QuareVex.General.IAgentSession this[int index] {
            get;
        }
    }
    
    /// <summary>
    /// Interface to access events of agent remove interaction
    /// </summary>
    public interface IAgentSessionRemoveInteractionEventValue : Dortarix.QuareVex.General.IAgentSessionStateChangedEventValue, Dortarix.QuareVex.General.ICommonEventValue {
        
        /// <summary>
        /// Interaction removed from agent session
        /// </summary>
        Dortarix.QuareVex.General.IInteractionLeg InteractionLeg {
            get;
        }
        
        /// <summary>
        /// Identifier of the external contex
        /// </summary>
        string Contact {
            get;
        }
        
        /// <summary>
        /// Reason to make the event raised
        /// </summary>
        Dortarix.QuareVex.General.AgentSessionEventReason Reason {
            get;
        }
        
        /// <summary>
        /// indicate if is the agent final segment
        /// </summary>
        bool FinalAgentSegment {
            get;
        }
        
        /// <summary>
        /// Operation date
        /// </summary>
        System.DateTime UTCCallOperationDate {
            get;
        }
        
        /// <summary>
        /// Outcome Reason for the call.
        /// </summary>
        Dortarix.QuareVex.General.OutcomeReasons OutcomeReasonID {
            get;
        }
        
        /// <summary>
        /// If False, wrapup timer should be activated.
        /// If True, Active agents should be requested to wrapup by pressing wrapup button.
        /// Non-Active agents should be requested to wrapup by opening the agent script.
        /// Connected to the Business outcome.
        /// </summary>
        bool OnDemandWrapup {
            get;
        }
        
        /// <summary>
        /// Agent's wrapup time (in seconds) for this call.
        /// Connected to the Business outcome.
        /// </summary>
        int WrapupTimeout {
            get;
        }
        
        /// <summary>
        /// Call Site ID
        /// </summary>
        int CallSiteID {
            get;
        }
    }
    
    /// <summary>
    /// This carries only a RecordToken beyond the base event. An empty token marks an automatic
    /// recording, as on the started event.
    /// </summary>
    public interface IAgentSessionScreenRecordingFailedEventValue : Dortarix.QuareVex.General.IAgentSessionStateChangedEventValue, Dortarix.QuareVex.General.ICommonEventValue {
        
        /// <summary>
        /// Token to indicate caller has started the recording. The caller might not be the same as the one who requested the screen recording. If empty it was an automatic recording.
        /// </summary>
        string RecordToken {
            get;
        }
    }
    
    /// <summary>
    /// Filename and RecordToken together identify the recording that was started.
    /// </summary>
    public interface IAgentSessionScreenRecordingStartedEventValue : Dortarix.QuareVex.General.IAgentSessionStateChangedEventValue, Dortarix.QuareVex.General.ICommonEventValue {
        
        /// <summary>
        /// File name of the recording that is being stored
        /// </summary>
        string Filename {
            get;
        }
        
        /// <summary>
        /// Token to indicate caller has started the recording. The caller might not be the same as the one who requested the screen recording. If empty it was an automatic recording.
        /// </summary>
        string RecordToken {
            get;
        }
        
        /// <summary>
        /// Indicates whether the automatic screen recording is shown on the browser client or not
        /// </summary>
        bool ShowAutomaticRecording {
            get;
        }
    }
    
    /// <summary>
    /// Handlers match this RecordToken with the one from the started event to pair start and stop.
    /// </summary>
    public interface IAgentSessionScreenRecordingStoppedEventValue : Dortarix.QuareVex.General.IAgentSessionStateChangedEventValue, Dortarix.QuareVex.General.ICommonEventValue {
        
        string RecordToken {
            get;
        }
    }
    
    /// <summary>
    /// Interface to access events of agent start contact
    /// </summary>
    public interface IAgentSessionStartInteractionEventValue : Dortarix.QuareVex.General.IAgentSessionStateChangedEventValue, Dortarix.QuareVex.General.ICommonEventValue {

        /// <summary>
        /// This has the same meaning as LastInteractionLegID on the other agent session events.
        /// </summary>
        int LastInteractionLegID {
            get;
        }
        
        /// <summary>
        /// This is the service at the start of the interaction. It may differ from the one in later
        /// assign-service events.
        /// </summary>
        Dortarix.QuareVex.General.IService Service {
            get;
        }
    }
    
    /// <summary>
    /// Interface to access common events of the agent session
    /// </summary>
    public interface IAgentSessionStateChangedEventValue : Dortarix.QuareVex.General.ICommonEventValue {
        
        /// <summary>
        /// Agent session that changed its state
        /// </summary>
        Dortarix.QuareVex.General.IAgentSession AgentSession {
            get;
        }
        
        /// <summary>
        /// Raised event
        /// </summary>
        Dortarix.QuareVex.General.AgentSessionEvent Event {
            get;
        }
        
        /// <summary>
        /// Agent session state 
        /// </summary>
        Dortarix.QuareVex.General.AgentSessionState State {
            get;
        }
        
        /// <summary>
        /// This is the permission set carried with the event. It lets handlers update allowed
        /// actions without querying the session again.
        /// </summary>
        Dortarix.QuareVex.General.IAgentSessionCanDo CanDo {
            get;
        }
        
        /// <summary>
        /// This is the agent's site. The interaction events carry CallSiteID separately.
        /// </summary>
        int AgentSiteID {
            get;
        }
    }
    
    /// <summary>
    /// Interface to access events of agent session terminate
    /// </summary>
    public interface IAgentSessionTerminateEventValue : Dortarix.QuareVex.General.IAgentSessionStateChangedEventValue, Dortarix.QuareVex.General.ICommonEventValue {
        
        /// <summary>
        /// This is the same last-leg identifier as on the other events, so handlers can tie
        /// termination to the final leg.
        /// </summary>
        int LastInteractionLegID {
            get;
        }
        
        /// <summary>
        /// State from the base interface holds the new state, and this holds the one it left.
        /// </summary>
        Dortarix.QuareVex.General.AgentSessionState PreviousState {
            get;
        }
    }
    
    /// <summary>
    /// Interface to access events of agent wrapup time out
    /// </summary>
    public interface IAgentSessionWrapupTimeoutEventValue : Dortarix.QuareVex.General.IAgentSessionStateChangedEventValue, Dortarix.QuareVex.General.ICommonEventValue {

        /// <summary>
        /// This gives the last leg at the time the wrapup timed out.
        /// </summary>
        int LastInteractionLegID {
            get;
        }
    }

    /// <summary>
    /// This derives from IAgentEventValue rather than the agent session event, so it is raised for
    /// the agent and not for a session.
    /// </summary>
    public interface IAgentSetExtensionEventValue : Dortarix.QuareVex.General.IAgentEventValue, Dortarix.QuareVex.General.ICommonEventValue {
        
        string Extension {
            get;
        }

        /// <summary>
        /// This holds the extension state reported together with Extension above.
        /// </summary>
        Dortarix.QuareVex.General.AgentExtensionState AgentExtensionState {
            get;
        }
    }
    
    /// <summary>
    /// Interface to access agent skills
    /// </summary>
    public interface IAgentSkill {
        
        /// <summary>
        /// Id of the agent skill
        /// </summary>
        int Id {
            get;
        }
        
        /// <summary>
        /// Skill name
        /// </summary>
        string Name {
            get;
        }
        
        /// <summary>
        /// Score for the given skill
        /// </summary>
        double Level {
            get;
        }
        
        /// <summary>
        /// Any class satisfies this member through object.ToString, so declaring it here does not
        /// force a new implementation.
        /// </summary>
        string ToString();
    }
    
    /// <summary>
    /// List of agents skills
    /// </summary>
    public interface IAgentSkillList {
        
        /// <summary>
        /// The number of interactions in the collection
        /// </summary>
        int Count {
            get;
        }
        
        /// <summary>
        /// Provides index accessor methods
        /// </summary>
        Dortarix.QuareVex.General.IAgentSkill this[int index] {
            get;
        }
        
        /// <summary>
        /// Returns a skill by name
        /// </summary>
        /// <param name="skillName">Skill name</param>
        /// <returns>IAgentSkill</returns>
        Dortarix.QuareVex.General.IAgentSkill this[string skillName] {
            get;
        }
        
        /// <summary>
        /// Verifies if skill id exists in agent skills
        /// </summary>
        /// <param name="skillId">Id of a skill</param>
        /// <returns>True if skill is present in list</returns>
        bool Contains(int skillId);
        
        /// <summary>
        /// Verifies if skill name exists in agent skills
        /// </summary>
        /// <param name="skillName">Name of a skill</param>
        /// <returns>True if skill is present in list</returns>
        bool Contains(string skillName);
        
        /// <summary>
        /// This is non-generic, so each entry is a DictionaryEntry whose key and value types are
        /// not fixed by the signature.
        /// </summary>
        System.Collections.IDictionaryEnumerator GetEnumerator();
        
        /// <summary>
        /// Returns the skills collection in a packed format
        /// </summary>
        /// <returns>Skills collection</returns>
        byte[] GetBytes();
    }
    
    /// <summary>
    /// Interface to access events of agent state changed 
    /// </summary>
    public interface IAgentStateChangedEventValue : Dortarix.QuareVex.General.IAgentEventValue, Dortarix.QuareVex.General.ICommonEventValue {
        
        /// <summary>
        /// CTI Agent State
        /// </summary>
        Dortarix.QuareVex.General.AgentState AgentState {
            get;
        }
    }
    
    /// <summary>
    /// This inherits AgentState from IAgentStateChangedEventValue and adds only DeliverViaACD.
    /// </summary>
    public interface IAgentStateChangedToReservedEventValue : Dortarix.QuareVex.General.IAgentStateChangedEventValue, Dortarix.QuareVex.General.IAgentEventValue, Dortarix.QuareVex.General.ICommonEventValue {
        
        /// <summary>
        /// True when the Reserved should be sent to ACD ExternalOutOfBound.Platform
        /// </summary>
        bool DeliverViaACD {
            get;
        }
    }
    
    /// <summary>
    /// Interface to access application state
    /// </summary>
    public interface IAppState {
        
        /// <summary>
        /// Application identifier
        /// </summary>
        int AppID {
            // This identifier is paired with State, which is a plain int. Its values are not
            // constrained by an enum here.
            get;
        }
        
        /// <summary>
        /// Application state
        /// </summary>
        int State {
            // State is an int, not an enum, so any value compiles.
            get;
        }
        
        /// <summary>
        /// Indicates the machine name where the application is running
        /// </summary>
        string HostName {
            get;
        }
        
        /// <summary>
        /// Indicates the application name of the executed component
        /// </summary>
        string AppName {
            get;
        }
    }
    
    /// <summary>
    /// This is an email attachment. Metadata comes from the properties, while the content is
    /// fetched only by calling Get.
    /// </summary>
    public interface IAttachment {
        
        /// <summary>
        /// Email attachment content id
        /// </summary>
        string ContentId {
            // This is used with IsInline for parts referenced from an HTML body.
            get;
        }
        
        /// <summary>
        /// Email attachment filename with extensions
        /// </summary>
        string FileName {
            get;
        }
        
        /// <summary>
        /// Email attachment content type
        /// </summary>
        string ContentType {
            get;
        }
        
        /// <summary>
        /// Email attachment file length in bytes
        /// </summary>
        long Length {
            get;
        }
        
        /// <summary>
        /// Email attachment flag that indicates if the file is inlined in HTML body
        /// </summary>
        bool IsInline {
            get;
        }
        
        /// <summary>
        /// Retrieves the specified attachment contents
        /// </summary>
        /// <returns>Byte array for the file.</returns>
        byte[] Get();
    }
    
    /// <summary>
    /// Object to be used by user applications to access base components configuration
    /// </summary>
    public interface IBaseService {
        
        /// <summary>
        /// Method to bypass the DNS and get the host IP based on the component identifier
        /// </summary>
        /// <param name="componentID">Component identifier to get the IP address for</param>
        /// <param name="hostsAndIPs">Hosts and IP addresses sent as reference, get parameter</param>
        /// <returns>The ip address of the requested machine</returns>
        string GetHostName(int componentID, string[] hostsAndIPs);
        
        /// <summary>
        /// Method to get all hosts of all base system components considering the IP version. 
        /// </summary>
        /// <param name="componentID">Component Identifier.</param>
        /// <returns>Dictionary of the destinations indexed by ip version.</returns>
        System.Collections.Generic.Dictionary<Dortarix.Tools.IPVersion, System.Collections.Generic.List<System.Collections.Generic.KeyValuePair<string, int>>> GetAllHosts(int componentID);
        
        /// <summary>
        /// Method to get all destinations of all base system components considering the IP version. 
        /// The destinations must be the ip address and port, example: 192.168.2.11:5060.
        /// </summary>
        /// <param name="ipVersion">Method will return an array of destinations for every Entity. Each destination defined by an IP address and a port number.</param>
        /// <returns>An IPEndPoint array indexed by the entity type.</returns>
        System.Collections.Generic.Dictionary<Dortarix.Tools.EntityType, System.Net.IPEndPoint[]> GetAllDestinations(Dortarix.Tools.IPVersion ipVersion);
        
        /// <summary>
        /// Obtains a list of the components that belong to a given application
        /// </summary>
        /// <param name="applicationName">Name of the application to get the components from</param>
        /// <returns>List of component IDs</returns>
        Dortarix.Tools.EntityType[] GetComponentsInApplication(string applicationName);
        
        /// <summary>
        /// This maps an int key to a list of physical locations for the given component app ID.
        /// </summary>
        System.Collections.Generic.Dictionary<int, System.Collections.Generic.List<Dortarix.QuareVex.General.PhysicalLocation>> GetAllPhysicalLocations(int componentAppID);
        
        /// <summary>
        /// The system ID is returned as a string, while SystemGUID below is a Guid.
        /// </summary>
        string GetOwnSystemID();
        
        /// <summary>
        /// GetConfigurationSystemIDs below returns the same element type, so the two lists can be
        /// compared directly.
        /// </summary>
        System.Collections.Generic.List<Dortarix.QuareVex.General.SystemIDInfo> GetSystemIDs();
        
        System.Collections.Generic.List<Dortarix.QuareVex.General.SystemIDInfo> GetConfigurationSystemIDs();
        
        /// <summary>
        /// This takes both a component app type and an ID, as two adjacent int values that are easy
        /// to swap.
        /// </summary>
        System.Collections.Generic.List<Dortarix.QuareVex.General.MediaConfigurationParameter> GetMediaConfigurationParameters(int componentAppType, int componentAppID);
        
        /// <summary>
        /// This is one of several separate connection string properties. RuntimeConnection further
        /// down has a similar name and is a different member.
        /// </summary>
        string RuntimeSystemConnection {
            get;
        }
        
        /// <summary>
        /// See RuntimeSystemConnection. Each connection string is its own property.
        /// </summary>
        string SystemConnection {
            get;
        }
        
        /// <summary>
        /// This is a separate connection string for OneProxy.
        /// </summary>
        string OneProxyConnection {
            get;
        }
        
        /// <summary>
        /// Gets the hosting domain when hosting applications are active
        /// </summary>
        string HostingDomain {
            get;
        }
        
        /// <summary>
        /// Gets the back-to-back domain when B2BUA is activated on the system
        /// </summary>
        string B2BDomain {
            get;
        }

        /// <summary>
        /// Method to start all components of the system with the configuration defined for this component
        /// </summary>
        void BootSystem();
        
        /// <summary>
        /// Method to shutdown all components of the system with the configuration defined for this component
        /// </summary>
        bool ShutdownSystem();
        
        /// <summary>
        /// Method used to know the result of the request process
        /// </summary>
        /// <param name="componentID">Element Identifier</param>
        /// <param name="result">Boolean variable which indicates if the system was booted or not</param>
        void BootSystemCB(int componentID, bool result);
        
        /// <summary>
        /// Gets the complete collection of system components with its state
        /// </summary>
        Dortarix.QuareVex.General.SystemState SystemState {
            get;
        }
        
        /// <summary>
        /// Gets the complete collection of system components with its state
        /// </summary>
        System.Collections.ArrayList CompleteSystemState {
            get;
        }
        
        /// <summary>
        /// Gets the complete collection of system components with its state
        /// </summary>
        System.Collections.ArrayList CompleteAppState {
            get;
        }
        
        /// <summary>
        /// Gets the instance list with metadata and from database
        /// </summary>
        [System.ObsoleteAttribute("Use new BaseServiceWebAPI")]
        Dortarix.QuareVex.General.IInstanceList Instances {
            get;
        }
        
        /// <summary>
        /// Gets the complete collection of system components with its state
        /// </summary>
        [System.ObsoleteAttribute("Use new BaseServiceWebAPI")]
        Dortarix.QuareVex.General.IInstanceList InstancesEx {
            get;
        }
        
        /// <summary>
        /// Gets the complete collection of system components with its state
        /// </summary>
        /// <param name="readState">Flag to indicate how state and versions are read
        /// true to get current actual state and versions from the apps rather than obtaining from table, false by default.</param>
        [System.ObsoleteAttribute("Use new BaseServiceWebAPI")]
        Dortarix.QuareVex.General.IInstanceList GetInstancesEx(bool readState);
        
        /// <summary>
        /// This is obsolete, with the message pointing to BaseServiceWebAPI. It looks up a single
        /// instance by name.
        /// </summary>
        [System.ObsoleteAttribute("Use new BaseServiceWebAPI")]
        Dortarix.QuareVex.General.IInstance GetInstance(string instanceName);
        
        /// <summary>
        /// Gets the complete collection of components since started
        /// </summary>
        System.Collections.Hashtable SystemComponents {
            get;
        }
        
        /// <summary>
        /// Get the configuration for a given application
        /// </summary>
        /// <returns>A DataSet with all configuration data of every application</returns>
        Dortarix.QuareVex.General.ConfigurationParametersDS GetSystemConfigurationParameters(int componentID);
        
        /// <summary>
        /// Get the configuration global for system
        /// </summary>
        /// <returns>A DataSet with all configuration data of every application</returns>
        Dortarix.QuareVex.General.ConfigurationParametersDS GetSystemConfigurationParameters();
        
        /// <summary>
        /// Get the configuration for a given application and the site it belongs.
        /// The site is found using the physical address provided as parameter.
        /// </summary>
        /// <returns>A DataSet with all parameters</returns>
        Dortarix.QuareVex.General.ConfigurationParametersDS GetSystemSiteConfigurationParameters(int componentID, string physicalAddress);
        
        /// <summary>
        /// sGet the configuration for a given application and the site it belongs.
        /// The site is found using the site identifier provided as parameter.
        /// </summary>
        /// <returns>A DataSet with all parameters</returns>
        Dortarix.QuareVex.General.ConfigurationParametersDS GetSystemSiteConfigurationParametersByID(int componentID, int siteID);
        
        /// <summary>
        /// profileID is a long, unlike the int component IDs used elsewhere on this interface.
        /// </summary>
        Dortarix.Tools.Trace.TraceParameters GetProfileTraceParameters(long profileID);
        
        /// <summary>
        /// This returns a report string for a component name.
        /// </summary>
        string Report(string componentName);
        
        /// <summary>
        /// The memory dump is taken as a char array under a report ID and component name.
        /// </summary>
        void Dumping(string reportID, string componentName, char[] memory);
        
        /// <summary>
        /// Get the Physical Location configuration parameters for a given 
        /// component Physical Location identifier
        /// </summary>
        /// <returns>A HashTable with all PARAMETER ID and its value</returns>
        System.Collections.Generic.Dictionary<string, string> GetSystemPhysicalLocationConfigurationParameters(int componentPhysicallLocationID);
        
        /// <summary>
        /// Get the Physical Location configuration parameters for a given 
        /// component Physical Location identifier
        /// </summary>
        /// <returns>A HashTable with all PARAMETER ID and its value</returns>
        System.Collections.Generic.List<Dortarix.QuareVex.General.StoragePath> GetSystemPhysicalLocationStorage(int componentPhysicalLocationID);
        
        /// <summary>
        /// Get the Storage configuration parameters given 
        /// a storage ID.
        /// </summary>
        /// <returns>A HashTable with all PARAMETER ID and its value</returns>
        Dortarix.QuareVex.General.StoragePath GetStoragePath(int storageID);
        
        /// <summary>
        /// Gets the system allowed IP Version
        /// </summary>
        Dortarix.Tools.IPVersion SystemIPVersion {
            get;
        }
        
        /// <summary>
        /// Gets the IP version used by the application or processes
        /// </summary>
        Dortarix.Tools.IPVersion AllowedIPVersions {
            get;
        }
        
        /// <summary>
        /// Gets the QuareVex communication protocol
        /// </summary>
        [System.ObsoleteAttribute("QuareVex Communication Protocol is no longer configurable. Assume CommunicationPr" +
            "otocol.DortarixV03.", false)]
        Dortarix.Tools.CommunicationProtocol QuareVexCommunicationProtocol {
            get;
        }
        
        /// <summary>
        /// Gets the analysis services information from the database
        /// </summary>
        [System.ObsoleteAttribute("Use new BaseServiceWebAPI")]
        System.Collections.Generic.Dictionary<int, Dortarix.QuareVex.General.AnalysisService> AnalysisServiceInfo {
            get;
        }
        
        /// <summary>
        /// Gets the system GUID
        /// </summary>
        System.Guid SystemGUID {
            get;
        }
        
        /// <summary>
        /// Gets the list of registered users in sip trunk side
        /// </summary>
        System.Collections.Generic.List<Dortarix.QuareVex.General.SipSystemSecurityUser> GetSipSystemSecurityUsers {
            get;
        }
        
        /// <summary>
        /// Gets the list of registered users in sip trunk side
        /// </summary>
        System.Collections.Generic.List<Dortarix.QuareVex.General.SipProxySecurityUser> GetSipProxySecurityUsers {
            get;
        }

        /// <summary>
        /// This returns a sequence of runtime connection strings, while RuntimeConnection returns a
        /// single one.
        /// </summary>
        System.Collections.Generic.IEnumerable<string> GetRuntimeConnections();
        
        /// <summary>
        /// Gets the Run-time connection string
        /// </summary>
        string RuntimeConnection {
            get;
        }
        
        /// <summary>
        /// Gets the Provisioning connection string
        /// </summary>
        string ProvisioningConnection {
            get;
        }
        
        /// <summary>
        /// Gets the logging connection string 
        /// </summary>
        string LoggingConnection {
            get;
        }
        
        /// <summary>
        /// Gets the reporting connection string 
        /// </summary>
        string ReportingConnection {
            get;
        }
        
        /// <summary>
        /// Gets the Historical reporting connection string 
        /// </summary>
        string HistoricalReportingConnection {
            get;
        }

        /// <summary>
        /// Method to start all components of the system with the configuration defined for this component
        /// </summary>
        void BootInstance();

        /// <summary>
        /// Method to suspend the application
        /// </summary>
        bool SuspendInstance();

        /// <summary>
        /// Method to shut down the application
        /// </summary>
        bool ForceShutdownInstance();
        
        /// <summary>
        /// Method used to know the result of the request process
        /// </summary>
        /// <param name="componentID">Element Indentifier</param>
        /// <param name="result">Boolean variable which indicates if the system was booted or not</param>
        void BootInstanceCB(int componentID, bool result);
        
        /// <summary>
        /// Method used to inform that the instance was suspended by administrator
        /// </summary>
        /// <param name="componentID">Element Indentifier</param>
        void SuspendInstanceCB(int componentID);
        
        /// <summary>
        /// Gets the complete collection of system components with its state
        /// </summary>
        Dortarix.QuareVex.General.InstanceState InstanceState {
            get;
        }

        /// <summary>
        /// Gets the complete collection of system components with its state
        /// </summary>
        System.Collections.ArrayList CompleteInstanceState {
            get;
        }
        
        /// <summary>
        /// Gets the complete collection of components in the instance since started
        /// </summary>
        System.Collections.Hashtable Components {
            get;
        }
        
        /// <summary>
        /// This answers from three strings (user, host, domain) that are passed by position.
        /// </summary>
        bool GetAgentHasNAT(string userName, string hostName, string domainName);
        
        /// <summary>
        /// Get the instance component configuration
        /// </summary>
        /// <returns>A DataSet with all configuration data of every component in the instance</returns>
        Dortarix.QuareVex.General.ConfigurationParametersDS GetInstanceConfigurationParameters(int componentID);
        
        /// <summary>
        /// Get the instance component configuration (does not read parameters from database)
        /// </summary>
        /// <returns>A DataSet with all configuration data of every component in the instance but does not read the parameters</returns>
        Dortarix.QuareVex.General.ConfigurationParametersDS GetConfigurationParameters(int componentID);
        
        /// <summary>
        /// Gets the list of registered users in sip trunk side
        /// </summary>
        System.Collections.Generic.List<Dortarix.QuareVex.General.SipProvSecurityUser> GetProvisioningSecurityUsers(string instanceName);
        
        /// <summary>
        /// Gets the list of registered users in sip trunk side
        /// </summary>
        System.Collections.Generic.List<Dortarix.QuareVex.General.SipProvSecurityUser> GetProvisioningSecurityUsersFromAllInstances();
        
        /// <summary>
        /// Gets the reporting services configuration from a given instance provisioning database.
        /// </summary>
        [System.ObsoleteAttribute("Use new BaseServiceWebAPI")]
        Dortarix.QuareVex.General.IReportingServicesConfiguration GetReportingServicesConfiguration(string instanceName);
        
        /// <summary>
        /// This takes no parameters.
        /// </summary>
        void RunMaintenanceTasksBaseService();
        
        /// <summary>
        /// This takes five strings in a fixed order, including the connection string, name, version
        /// and stored procedure name, so they are easy to misorder.
        /// </summary>
        void RunCreateCleanUpTaskBaseService(string connectionString, string name, string version, string spName, string description);
        
        /// <summary>
        /// This has the same five-string shape as RunCreateCleanUpTaskBaseService.
        /// </summary>
        void RunCreatePostUpgradeTaskBaseService(string connectionString, string name, string version, string spName, string description);
        
        /// <summary>
        /// This is the same as the post-upgrade task above, except it takes a codeName in place of
        /// spName.
        /// </summary>
        void RunCreatePostUpgradeTaskCodeBaseService(string connectionString, string name, string version, string codeName, string description);
        
        /// <summary>
        /// This takes the analysis service map in the same shape as the obsolete
        /// AnalysisServiceInfo property.
        /// </summary>
        void DatawarehouseMaintenance(System.Collections.Generic.Dictionary<int, Dortarix.QuareVex.General.AnalysisService> analysisServiceInfo);
        /// <summary>
        /// This takes the same map as DatawarehouseMaintenance plus a reporting services location.
        /// </summary>
        void CubeMaintenance(System.Collections.Generic.Dictionary<int, Dortarix.QuareVex.General.AnalysisService> analysisServiceInfo, string reportingServicesLocation);
        
        /// <summary>
        /// This is an int timeout, and its unit is not stated in the interface.
        /// </summary>
        int GetDataWarehouseExecutionTimeout();
        
        bool GetDataWarehouseSynchronous();
        
        /// <summary>
        /// This is one of two overloads that refresh component location, either from an event value
        /// or from node info.
        /// </summary>
        void RefreshComponentLocation(Dortarix.QuareVex.General.IComponentLocationEventValue eventValue);
        
        /// <summary>
        /// See the event value overload above.
        /// </summary>
        void RefreshComponentLocation(Dortarix.QuareVex.General.INodeInfo nodeInfo);
    }
    
    /// <summary>
    /// This enumerates IBusinessOutcomeNode and also exposes indexed Get and two ways to add, at
    /// the end or at the front.
    /// </summary>
    public interface IBusinessOutcomeList : System.Collections.Generic.IEnumerable<Dortarix.QuareVex.General.IBusinessOutcomeNode>, System.Collections.IEnumerable {
        
        /// <summary>
        /// Provide the Size of the List.
        /// </summary>
        int Count {
            get;
        }
        
        /// <summary>
        /// This uses index-based access. Count gives the range.
        /// </summary>
        Dortarix.QuareVex.General.IBusinessOutcomeNode Get(int index);
        
        /// <summary>
        /// This appends a node at the end, as opposed to AddFirst below.
        /// </summary>
        void Add(Dortarix.QuareVex.General.IBusinessOutcomeNode node);
        
        /// <summary>
        /// This puts a node in front, so the order of the list depends on which add method was
        /// used.
        /// </summary>
        void AddFirst(Dortarix.QuareVex.General.IBusinessOutcomeNode bo);
    }
    
    /// <summary>
    /// Object to Represent A Business Outcome in the downloaded service
    /// </summary>
    public interface IBusinessOutcomeNode {
        
        /// <summary>
        /// Provide the number of children for the Business Outcome
        /// </summary>
        int Count {
            get;
        }
        
        /// <summary>
        /// Provide the List of children for the Business Outcome
        /// </summary>
        Dortarix.QuareVex.General.IBusinessOutcomeList Children {
            get;
        }
        
        /// <summary>
        /// Provide the Name for the Business Outcome
        /// </summary>
        string Name {
            get;
        }
        
        /// <summary>
        /// Provide the Id of the Business Outcome
        /// </summary>
        int Id {
            get;
        }
        
        /// <summary>
        /// A BO is selectable if it can be reported by the agent.
        /// </summary>
        bool Selectable {
            get;
        }
        
        /// <summary>
        /// This appends a child. It is the node-level counterpart of IBusinessOutcomeList.Add.
        /// </summary>
        void AddChild(Dortarix.QuareVex.General.IBusinessOutcomeNode bo);
        
        /// <summary>
        /// This puts a child first, like IBusinessOutcomeList.AddFirst.
        /// </summary>
        void AddChildFirst(Dortarix.QuareVex.General.IBusinessOutcomeNode bo);
        
        /// <summary>
        /// Perform a recursive search for the Business Outcome by Identifier
        /// </summary>
        /// <param name="id">Node Id to find</param>
        /// <returns>Found BO or null</returns>
        Dortarix.QuareVex.General.IBusinessOutcomeNode GetNode(int id);
    }
    
    /// <summary>
    /// Interface to access call
    /// </summary>
    public interface ICall : Dortarix.QuareVex.General.IInteractionLeg {
        
        /// <summary>
        /// This is the call data object for the call. Its members are not declared in this
        /// interface.
        /// </summary>
        Dortarix.QuareVex.General.ICallData CallData {
            get;
        }
        
        /// <summary>
        /// Allowed operations on the interaction
        /// </summary>
        Dortarix.QuareVex.General.ICanDo CanDoOperation();
        
        /// <summary>
        /// Method to destroy signaling side of the connection
        /// </summary>
        void DestroyTelephony();
        
        /// <summary>
        /// This is kept beside LocalSIPCallID. The two are separate strings, so code matching SIP
        /// dialogs must pick the right side.
        /// </summary>
        string RemoteSIPCallID {
            get;
        }
        
        /// <summary>
        /// See RemoteSIPCallID.
        /// </summary>
        string LocalSIPCallID {
            get;
        }
        
        /// <summary>
        /// User data in content of the SIP message User-To-User header in xml schema format.
        /// </summary>
        string SIPData {
            get;
        }
        
        /// <summary>
        /// This overload is kept for existing callers. The ObsoleteAttribute has no error flag, so
        /// it only raises a compiler warning, and every implementation of ICall must still provide
        /// the method.
        /// </summary>
        [System.ObsoleteAttribute("This method is deprecated. Use the deliver overload with the full set of parameters" +
            ".")]
        void Deliver(Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler cb, object state, int externalContextID, string sipData, string deliverTo, string displayName, int localAnswerTimeout, bool record, bool inShowAutomaticRecording, bool noEarlyMedia);
        
        /// <summary>
        /// This is the same as the previous overload plus disconnectOnRecordingFail. That parameter
        /// is Nullable&lt;bool&gt;, so a caller can leave it unset instead of forcing true or
        /// false.
        /// </summary>
        [System.ObsoleteAttribute("This method is deprecated. Use the Deliver overload with the full set of parameters" +
            ".")]
        void Deliver(Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler cb, object state, int externalContextID, string sipData, string deliverTo, string displayName, int localAnswerTimeout, bool record, System.Nullable<bool> disconnectOnRecordingFail, bool inShowAutomaticRecording, bool noEarlyMedia);
        
        /// <summary>
        /// This is the longest positional Deliver overload, adding outgoingAddress, chargingNumber
        /// and a Nullable anonymous flag. It is obsolete in favour of the DeliverParameters
        /// overload.
        /// </summary>
        [System.ObsoleteAttribute("This method is deprecated. Use the Deliver overload with the DeliverParameters para" +
            "meter")]
        void Deliver(Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler cb, object state, int externalContextID, string sipData, string deliverTo, string displayName, int localAnswerTimeout, bool record, System.Nullable<bool> disconnectOnRecordingFail, bool inShowAutomaticRecording, bool noEarlyMedia, string outgoingAddress, string chargingNumber, System.Nullable<bool> anonymous);
        
        /// <summary>
        /// This is the Deliver overload that the obsolete variants point to. Optional values travel
        /// in DeliverParameters instead of a growing argument list, so new options can be added
        /// without changing this signature. Only externalContextID and deliverTo remain positional.
        /// </summary>
        void Deliver(Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler cb, object state, int externalContextID, string deliverTo, Dortarix.QuareVex.General.DeliverParameters optionalParameters);
        
        /// <summary>
        /// This is the current Overflow overload. Its optional values go in OverflowParameters,
        /// which the two obsolete overloads below point to.
        /// </summary>
        void Overflow(Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler cb, object state, int externalContextID, Dortarix.QuareVex.General.OverflowParameters parameters);
        
        /// <summary>
        /// This is an obsolete positional form. It differs from the next overload only by
        /// chargingNumber and anonymousCall, and two adjacent bool parameters (useRefer,
        /// noEarlyMedia) are easy to swap by position.
        /// </summary>
        [System.ObsoleteAttribute("This method is deprecated. Use the Overflow overload with the OverflowParameters pa" +
            "rameter")]
        void Overflow(Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler cb, object state, int externalContextID, string sipData, string overflowTo, string outgoingAddress, string chargingNumber, bool anonymousCall, int remoteAnswerTimeout, bool useRefer, bool noEarlyMedia);
        
        /// <summary>
        /// This is an obsolete positional form without charging number or anonymity. It warns at
        /// compile time but must still be implemented.
        /// </summary>
        [System.ObsoleteAttribute("This method is deprecated. Use the Overflow overload with the OverflowParameters pa" +
            "rameter")]
        void Overflow(Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler cb, object state, int externalContextID, string sipData, string overflowTo, string outgoingAddress, int remoteAnswerTimeout, bool useRefer, bool noEarlyMedia);
        
        /// <summary>
        /// Both cb and inEventHandler are RemoteCallBackHandler, so swapping them still compiles.
        /// cb takes the result of the Park request, and inEventHandler is the separate handler
        /// passed for events on the parked call. The inParkEventContext and inParkSeq values given
        /// here are the ones that Speak and GetSpeechResponse take again as parkEventContext and
        /// parkSeq.
        /// </summary>
        void Park(Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler cb, object inState, string inParkEventContext, string url, string displayName, int inParkSeq, Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler inEventHandler);
        
        /// <summary>
        /// Takes the same parkEventContext, parkSeq, displayName and eventHandler shape as Park,
        /// plus the speech settings, the TTS and STT adapter names and the DTMF string. The
        /// awaitResponse flag sits among the strings and ints, so a positional call that misorders
        /// the arguments can still compile.
        /// </summary>
        void Speak(Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler cb, object state, string parkEventContext, Dortarix.QuareVex.General.SpeechInfo info, string ttsAdapter, string sttAdapter, string dtmf, bool awaitResponse, string displayName, int parkSeq, Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler eventHandler);
        
        /// <summary>
        /// Shares the park context, sequence and event handler parameters with Park and Speak. Like
        /// Speak, it takes a separate eventHandler beside cb, so keep the two handler arguments in
        /// their declared order.
        /// </summary>
        void GetSpeechResponse(Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler cb, object state, string parkEventContext, string language, string sttAdapter, string dtmf, string displayName, int parkSeq, Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler eventHandler);
        
        /// <summary>
        /// This sends a text message on the call. Its sibling SendInstantMessageStatus takes a
        /// status string in the same position, and both are string, so mixing them up compiles.
        /// </summary>
        void SendInstantMessage(Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler cb, object state, string message);
        
        /// <summary>
        /// See SendInstantMessage. Only the method name tells a status from a message.
        /// </summary>
        void SendInstantMessageStatus(Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler cb, object state, string status);
        
        /// <summary>
        /// referTo is the only target argument and is passed as a plain string.
        /// </summary>
        void Refer(Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler cb, object state, string referTo);
        
        /// <summary>
        /// rejectReason is a plain int rather than an enum, so any integer compiles.
        /// </summary>
        void Reject(Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler cb, object state, int rejectReason);
        
        /// <summary>
        /// Termination method for the call
        /// </summary>
        void Hangup(Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler cb, object state);
        
        /// <summary>
        /// This obsolete overload takes the hold media files as two plain strings, so audioFile and
        /// videoFile must be passed in declared order.
        /// </summary>
        [System.ObsoleteAttribute("This method is deprecated. Use the Hold overload with the HoldParameters parameter")]
        void Hold(Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler cb, object state, string audioFile, string videoFile);
        
        /// <summary>
        /// This is the current Hold overload. Optional values are carried in HoldParameters, while
        /// the obsolete overload above takes audioFile and videoFile positionally.
        /// </summary>
        void Hold(Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler cb, object state, Dortarix.QuareVex.General.HoldParameters optionalParameters);
        
        /// <summary>
        /// This is the counterpart of Hold. It takes no parameters beyond the callback and state.
        /// </summary>
        void Retrieve(Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler cb, object state);
        
        /// <summary>
        /// This Extend overload takes chargingNumber and anonymousCall with a plain bool
        /// showAutomaticRecording last. It has many adjacent string parameters, which are easy to
        /// misorder by position.
        /// </summary>
        void Extend(Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler cb, object state, int externalContextID, string sipData, string extendTo, string audioFile, string videoFile, string outgoingAddress, string chargingNumber, bool anonymousCall, string audioPrefix, string videoPrefix, Dortarix.QuareVex.General.InteractionMediaType requestedMediaType, int remoteAnswerTimeout, bool showAutomaticRecording);
        
        /// <summary>
        /// This is the same as the previous overload plus a Nullable disconnectOnRecordingFail
        /// placed just before showAutomaticRecording.
        /// </summary>
        void Extend(Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler cb, object state, int externalContextID, string sipData, string extendTo, string audioFile, string videoFile, string outgoingAddress, string chargingNumber, bool anonymousCall, string audioPrefix, string videoPrefix, Dortarix.QuareVex.General.InteractionMediaType requestedMediaType, int remoteAnswerTimeout, System.Nullable<bool> disconnectOnRecordingFail, bool showAutomaticRecording);
        
        /// <summary>
        /// This obsolete Extend has no charging number or anonymity. Its argument order otherwise
        /// matches the overloads above.
        /// </summary>
        [System.ObsoleteAttribute("This method is deprecated. Use the overload with the full set of parameters.")]
        void Extend(Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler cb, object state, int externalContextID, string sipData, string extendTo, string audioFile, string videoFile, string outgoingAddress, string audioPrefix, string videoPrefix, Dortarix.QuareVex.General.InteractionMediaType requestedMediaType, int remoteAnswerTimeout, bool showAutomaticRecording);
        
        /// <summary>
        /// This is the non-obsolete form of the previous overload, adding the Nullable
        /// disconnectOnRecordingFail. It still omits chargingNumber and anonymousCall.
        /// </summary>
        void Extend(Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler cb, object state, int externalContextID, string sipData, string extendTo, string audioFile, string videoFile, string outgoingAddress, string audioPrefix, string videoPrefix, Dortarix.QuareVex.General.InteractionMediaType requestedMediaType, int remoteAnswerTimeout, System.Nullable<bool> disconnectOnRecordingFail, bool showAutomaticRecording);
        
        /// <summary>
        /// This is the oldest Extend shape. It has no outgoingAddress, and its parameter names
        /// carry the in prefix, which does not affect callers.
        /// </summary>
        [System.ObsoleteAttribute("This method is deprecated. Use the overload with the full set of parameters.")]
        void Extend(Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler cb, object inState, int inExternalContextID, string inSIPData, string extendTo, string audioFile, string videoFile, string audioPrefix, string videoPrefix, Dortarix.QuareVex.General.InteractionMediaType requestedMediaType, int remoteAnswerTimeout);
        
        /// <summary>
        /// This is the non-obsolete Transfer on ICall. Both flags are Nullable&lt;bool&gt;, so each
        /// can be left unset by passing null rather than being forced to true or false.
        /// </summary>
        void Transfer(Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler cb, object state, System.Nullable<bool> useRefer, System.Nullable<bool> stopRecordingOnTransferOut);
        
        /// <summary>
        /// This is an obsolete overload that sets only useRefer. It is still a required interface
        /// member for every implementation.
        /// </summary>
        [System.ObsoleteAttribute("This method is deprecated, please use Transfer(RemoteCallBackHandler, object, Tran" +
            "sferParameters) instead.")]
        void Transfer(Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler cb, object state, System.Nullable<bool> useRefer);
        
        /// <summary>
        /// This is an obsolete overload with no options at all. Callers that move to the current
        /// overload can pass null for both flags.
        /// </summary>
        [System.ObsoleteAttribute("This method is deprecated, please use Transfer(RemoteCallBackHandler, object, Tran" +
            "sferParameters) instead.")]
        void Transfer(Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler cb, object state);
        
        /// <summary>
        /// This takes only the callback and state. The legs to alternate are not named in the
        /// signature.
        /// </summary>
        void Alternate(Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler cb, object state);
        
        /// <summary>
        /// Like Alternate, the parties are not passed as arguments.
        /// </summary>
        void Conference(Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler cb, object state);
        
        /// <summary>
        /// This is the current BlindTransfer overload. Its optional values go in
        /// BlindTransferParameters, which the obsolete overloads below point to.
        /// </summary>
        void BlindTransfer(Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler cb, object state, Dortarix.QuareVex.General.BlindTransferParameters parameters);
        
        /// <summary>
        /// This is an obsolete positional form. useRefer is the last argument and directly follows
        /// showAutomaticRecording, both plain bool.
        /// </summary>
        [System.ObsoleteAttribute("This method is deprecated, please use BlindTransfer(RemoteCallBackHandler, object, " +
            "BlindTransferParameters) instead.")]
        void BlindTransfer(Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler cb, object state, int externalContextID, string sipData, string transferTo, string audioFile, string videoFile, string outgoingAddress, string chargingNumber, bool anonymousCall, string audioPrefix, string videoPrefix, int remoteAnswerTimeout, bool showAutomaticRecording, bool useRefer);
        
        /// <summary>
        /// This is the same as the previous overload without useRefer. It is obsolete.
        /// </summary>
        [System.ObsoleteAttribute("This method is deprecated, please use BlindTransfer(RemoteCallBackHandler, object, " +
            "BlindTransferParameters) instead.")]
        void BlindTransfer(Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler cb, object state, int externalContextID, string sipData, string transferTo, string audioFile, string videoFile, string outgoingAddress, string chargingNumber, bool anonymousCall, string audioPrefix, string videoPrefix, int remoteAnswerTimeout, bool showAutomaticRecording);
        
        /// <summary>
        /// This is an obsolete form without chargingNumber and anonymousCall.
        /// </summary>
        [System.ObsoleteAttribute("This method is deprecated, please use BlindTransfer(RemoteCallBackHandler, object, " +
            "BlindTransferParameters) instead.")]
        void BlindTransfer(Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler cb, object state, int externalContextID, string sipData, string transferTo, string audioFile, string videoFile, string outgoingAddress, string audioPrefix, string videoPrefix, int remoteAnswerTimeout, bool showAutomaticRecording);
        
        /// <summary>
        /// This is the oldest obsolete BlindTransfer. It has no outgoingAddress and no
        /// showAutomaticRecording.
        /// </summary>
        [System.ObsoleteAttribute("This method is deprecated, please use BlindTransfer(RemoteCallBackHandler, object, " +
            "BlindTransferParameters) instead.")]
        void BlindTransfer(Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler cb, object state, int externalContextID, string sipData, string transferTo, string audioFile, string videoFile, string audioPrefix, string videoPrefix, int remoteAnswerTimeout);
        
        /// <summary>
        /// The cancelConnected flag is required here, and the overload without it is obsolete.
        /// </summary>
        void CancelPredictive(Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler cb, object state, bool cancelConnected);
        
        /// <summary>
        /// This is an obsolete overload without cancelConnected. It is still required of every
        /// ICall implementation.
        /// </summary>
        [System.ObsoleteAttribute("This method is deprecated. Use the CancelPredictive overload with the full set of p" +
            "arameters.")]
        void CancelPredictive(Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler cb, object state);
        
        /// <summary>
        /// helpTo is a non-generic ArrayList, so the element type is not fixed by the signature.
        /// Whatever the implementation expects must be put in by callers.
        /// </summary>
        void SupervisorHelp(Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler cb, object state, string sipData, System.Collections.ArrayList helpTo, string audioFile, string videoFile, string outgoingAddress, string chargingNumber, bool anonymousCall, string audioPrefix, string videoPrefix, Dortarix.QuareVex.General.InteractionMediaType requestedMediaType);
        
        /// <summary>
        /// This is the obsolete SupervisorHelp without chargingNumber and anonymousCall. Its
        /// obsolete message mentions blindtransfer, while the member itself is SupervisorHelp.
        /// </summary>
        [System.ObsoleteAttribute("This method is deprecated. Use the blindtransfer overload with the full set of par" +
            "ameters.")]
        void SupervisorHelp(Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler cb, object state, string sipData, System.Collections.ArrayList helpTo, string audioFile, string videoFile, string outgoingAddress, string audioPrefix, string videoPrefix, Dortarix.QuareVex.General.InteractionMediaType requestedMediaType);
        
        /// <summary>
        /// Start a Call ListenIn
        /// </summary>
        /// <param name="cb">Remote Call-Back Handler</param>
        /// <param name="state">User State</param>
        /// <param name="listenerAddress">ListenIn Address</param>
        /// <param name="audioPrefix">Preferred prefix for audio announcement</param>
        /// <param name="videoPrefix">Preferred prefix for video announcement</param>
        /// <param name="requestedMediaType">Video or Audio</param>
        void ListenIn(Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler cb, object state, string listenerAddress, string audioPrefix, string videoPrefix, Dortarix.QuareVex.General.InteractionMediaType requestedMediaType, string chargingNumber, bool anonymousCall, string outgoingAddress);
        
        /// <summary>
        /// Start a Call ListenIn
        /// </summary>
        /// <param name="cb">Remote Call-Back Handler</param>
        /// <param name="state">User State</param>
        /// <param name="listenerAddress">ListenIn Address</param>
        /// <param name="audioPrefix">Preferred prefix for audio announcement</param>
        /// <param name="videoPrefix">Preferred prefix for video announcement</param>
        /// <param name="requestedMedia">Video or Audio</param>
        [System.ObsoleteAttribute("This method is deprecated. Use the blindtransfer overload with the full set of par" +
            "ameters.")]
        void ListenIn(Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler cb, object state, string listenerAddress, string audioPrefix, string videoPrefix, Dortarix.QuareVex.General.InteractionMediaType requestedMediaType, string chargingNumber, bool anonymousCall);
        
        /// <summary>
        /// Start a Call ListenIn
        /// </summary>
        /// <param name="cb">Remote Call-Back Handler</param>
        /// <param name="state">User State</param>
        /// <param name="listenerAddress">ListenIn Address</param>
        /// <param name="audioPrefix">Preferred prefix for audio announcement</param>
        /// <param name="videoPrefix">Preferred prefix for video announcement</param>
        /// <param name="requestedMedia">Video or Audio</param>
        [System.ObsoleteAttribute("This method is deprecated. Use the blindtransfer overload with the full set of par" +
            "ameters.")]
        void ListenIn(Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler cb, object state, string listenerAddress, string audioPrefix, string videoPrefix, Dortarix.QuareVex.General.InteractionMediaType requestedMediaType);
        
        /// <summary>
        /// Start a Call ListenIn
        /// </summary>
        /// <param name="cb">Remote Call-Back Handler</param>
        /// <param name="state">User State</param>
        /// <param name="listenerAddress">ListenIn Address</param>
        [System.ObsoleteAttribute("This method is deprecated. Use the blindtransfer overload with the full set of par" +
            "ameters.")]
        void ListenIn(Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler cb, object state, string listenerAddress);
        
        /// <summary>
        /// This is the plainest StartRecord. The overloads below add isAutomaticRecord and a
        /// Nullable disconnectOnRecordingFail.
        /// </summary>
        void StartRecord(Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler cb, object state);
        
        /// <summary>
        /// isAutomaticRecord is a plain bool, and it is not Nullable as disconnectOnRecordingFail
        /// is in the next overload.
        /// </summary>
        void StartRecord(Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler cb, object state, bool isAutomaticRecord);
        
        /// <summary>
        /// disconnectOnRecordingFail is Nullable&lt;bool&gt;, so null leaves it unset.
        /// isAutomaticRecord must be given.
        /// </summary>
        void StartRecord(Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler cb, object state, System.Nullable<bool> disconnectOnRecordingFail, bool isAutomaticRecord);
        
        /// <summary>
        /// This is the plainest StopRecord. The next overload adds stopAutomaticRecord.
        /// </summary>
        void StopRecord(Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler cb, object state);
        
        /// <summary>
        /// stopAutomaticRecord mirrors isAutomaticRecord on StartRecord.
        /// </summary>
        void StopRecord(Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler cb, object state, bool stopAutomaticRecord);
        
        /// <summary>
        /// This takes only the callback and state. It is the counterpart of Deliver by name.
        /// </summary>
        void CancelDeliver(Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler cb, object state);
        
        /// <summary>
        /// This takes only the callback and state.
        /// </summary>
        void Accept(Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler cb, object state);
        
        /// <summary>
        /// Shelve the interaction
        /// </summary>
        void Shelve(Dortarix.QuareVex.General.Remoting.RemoteCallBackHandler cb, object state, Dortarix.QuareVex.General.ShelveParameters parameters);
        
        /// <summary>
        /// Call state following the apple colors code
        /// </summary>
        Dortarix.QuareVex.General.NotificationCallState CallState {
            // Callers read this together with StateAttribute below.
            get;
        }
        
        /// <summary>
        /// This is read together with CallState.
        /// </summary>
        Dortarix.QuareVex.General.NotificationStateAttribute StateAttribute {
            get;
        }
    }
    
    /// <summary>
    /// Interface to access events of call control connected 
    /// </summary>
    public interface ICallControlConnectedEventValue : Dortarix.QuareVex.General.ICallControlStateChangedEventValue, Dortarix.QuareVex.General.ICommonEventValue {
        
        /// <summary>
        /// The listener sip address
        /// </summary>
        string ListenerSIPAddress {
            // This is the only addition over the call-control state event. It holds the listener's
            // SIP address as a string.
            get;
        }
    }
}
