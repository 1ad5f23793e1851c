/*
 * Carries the payload of each session transition as objects set by their constructors and read
 * through getters. Every class derives from SessionStateChangedEventValue, passing it the session,
 * event, state, service, event time and call site, and adds only the fields one kind of transition
 * needs. Most ToString overrides write an "-> SESSION ( Kind | State )" prefix with their own
 * fields and then append the base text. The overflow-failed value instead writes the session,
 * service and call site itself, and the end and terminate values print a fixed label in place of
 * State.
 */
using System;

using Dortarix.Tools;

#pragma warning disable 1591

namespace Dortarix.QuareVex.General.Serialization.EventValues
{
    /// <summary>Class that defines all possible values published in a sessionStateChanged</summary>
    [Serializable()]
    public class SessionDeassignAgentEventValue : SessionStateChangedEventValue, ISessionDeassignAgentEventValue
    {
        /// <summary>
        /// Typed as SessionEventReason here, whereas the reject and overflow values carry their
        /// reason as a plain int.
        /// </summary>
        private readonly SessionEventReason reason;
        /// <summary>
        /// The agent is not passed to the base; this class holds it alongside the reason the agent
        /// was removed.
        /// </summary>
        public SessionDeassignAgentEventValue(ISession session, SessionEvent _event, SessionState state, IAgent agent, SessionEventReason reason, IService service, DateTime eventDate, int callSiteID) : base(session, _event, state, service, eventDate, callSiteID)
        {
            Agent = agent;
            this.reason = reason;
        }


        /// <summary>
        /// The public setter allows the agent to be replaced after construction. ToString reads
        /// Agent.AgentID and throws if Agent is null.
        /// </summary>
        public IAgent Agent { get; set; }
        public SessionEventReason Reason => reason;


        public override string ToString()
        {
            return "-> SESSION ( DeAssignAgent | " + State + " ) A:" + Agent.AgentID + " Reason:" + Reason + " " +  base.ToString();
        }
    }


    /// <summary>
    /// Value for a session delivered to an agent, with the session type.
    /// </summary>
    [Serializable()]
    public class SessionDeliverEventValue : SessionStateChangedEventValue, ISessionDeliverEventValue
    {
        private readonly SessionType type;
        public SessionDeliverEventValue(ISession session, SessionEvent _event, SessionState state, IAgent agent, SessionType type, IService service, DateTime eventDate, int callSiteID) : base(session, _event, state, service, eventDate, callSiteID)
        {
            // As in the deassign value, the agent stays in this class and is settable; ToString
            // needs it non-null.
            Agent = agent;
            this.type = type;
        }


        public IAgent Agent { get; set; }
        public SessionType Type => type;

        public override string ToString()
        {
            return "-> SESSION ( Deliver | " + State + " ) A:" + Agent.AgentID + " ST:" + Type + " "  + base.ToString();
        }
    }


    /// <summary>
    /// The preview, connecting, working and wrap-up values add no fields. Apart from the event and
    /// state stored in the base, each one differs only by its class and the label written by
    /// ToString.
    /// </summary>
    [Serializable()]
    public class SessionPreviewEventValue : SessionStateChangedEventValue, ISessionPreviewEventValue
    {
        public SessionPreviewEventValue(ISession session, SessionEvent _event, SessionState state, IService service, DateTime eventDate, int callSiteID) : base(session, _event, state, service, eventDate, callSiteID) { }

        public override string ToString()
        {
            return "-> SESSION ( Preview | " + State + " ) " + base.ToString();
        }
    }

    [Serializable()]
    public class SessionConnectingEventValue : SessionStateChangedEventValue, ISessionConnectingEventValue
    {
        public SessionConnectingEventValue(ISession session, SessionEvent _event, SessionState state, IService service, DateTime eventDate, int callSiteID) : base (session, _event, state, service, eventDate, callSiteID) { }

        public override string ToString()
        {
            return "-> SESSION ( Connecting | " + State + " ) " + base.ToString();
        }
    }

    [Serializable()]
    public class SessionWorkingEventValue : SessionStateChangedEventValue, ISessionWorkingEventValue
    {
        public SessionWorkingEventValue(ISession session, SessionEvent _event, SessionState state, IService service, DateTime eventDate, int callSiteID) : base (session, _event, state, service, eventDate, callSiteID) { }
        public override string ToString()
        {
            return "-> SESSION ( Working | " + State + " ) " + base.ToString();
        }
    }

    [Serializable()]
    public class SessionWrapupEventValue : SessionStateChangedEventValue, ISessionWrapupEventValue
    {
        public SessionWrapupEventValue(ISession session, SessionEvent _event, SessionState state, IService service, DateTime eventDate, int callSiteID) : base(session, _event, state, service, eventDate, callSiteID) { }
        public override string ToString()
        {
            return "-> SESSION ( Wrapup | " + State + " ) " + base.ToString();
        }
    }

    /// <summary>
    /// Value for a rejected session. Its Reason is a raw int rather than an enum, so the log text
    /// shows a bare number.
    /// </summary>
    [Serializable()]
    public class SessionRejectEventValue : SessionStateChangedEventValue, ISessionRejectEventValue
    {
        private readonly int reason;
        private readonly SessionType type;
        public SessionRejectEventValue (ISession session, SessionEvent _event, SessionState state, int reason, SessionType type, IService service, DateTime eventDate, int callSiteID) : base (session, _event, state, service, eventDate, callSiteID)
        {
            this.reason = reason;
            this.type = type;
        }
        public int Reason => reason;
        public SessionType Type => type;

        public override string ToString()
        {
            return "-> SESSION ( Reject | " + State + " ) Reason:" + Reason + " ST:" + Type + " "  + base.ToString();
        }
    }

    /// <summary>
    /// Value for a session overflowing, with the contact, reason code, session type and interaction
    /// involved. The interactionID comes last in the constructor, after callSiteID.
    /// </summary>
    [Serializable()]
    public class SessionOverflowEventValue : SessionStateChangedEventValue, ISessionOverflowEventValue
    {
        private readonly string contact;
        private readonly int interactionID;
        private readonly int reason;
        private readonly SessionType type;
        public SessionOverflowEventValue(ISession session, SessionEvent _event, SessionState state, string contact, int reason, SessionType type, IService service, DateTime eventDate, int callSiteID, int interactionID) : base(session, _event, state, service, eventDate, callSiteID)
        {
            this.contact = contact;
            this.reason = reason;
            this.type = type;
            this.interactionID = interactionID;
        }
        public string Contact => contact;
        public int Reason => reason;
        public SessionType Type => type;
        public int InteractionID => interactionID;

        public override string ToString()
        {
            return "-> SESSION ( Overflow | " + State + " ) Contact:" + Contact + " Reason:" + Reason + " ST:" + Type + " I:" + InteractionID + " " + base.ToString();
        }
    }

    /// <summary>
    /// Extends the overflow value, so it has every overflow field plus the reason the overflow
    /// failed. Its constructor forwards the first ten arguments to the overflow constructor
    /// unchanged.
    /// </summary>
    [Serializable()]
    public class SessionOverflowFailedEventValue : SessionOverflowEventValue, ISessionOverflowFailedEventValue
    {
        private readonly SessionEventReason overflowFailedReason;
        public SessionOverflowFailedEventValue(ISession session, SessionEvent _event, SessionState state, string contact, int reason, SessionType type, IService service, DateTime eventDate, int callSiteID, int interactionID, SessionEventReason overflowFailedReason) : base(session, _event, state, contact, reason, type, service, eventDate, callSiteID, interactionID)
        {
            this.overflowFailedReason = overflowFailedReason;
        }

        public SessionEventReason OverflowFailedReason => overflowFailedReason;

        public override string ToString()
        {
            // Does not append base.ToString(); it writes Session.SessionID, the service and
            // CallSiteID itself, so whatever the base override writes is absent here. A null
            // Service prints "SR:-1", and a null Session throws.
            return "-> SESSION ( OverflowFailed | " + State + " ) FailedReason:" + overflowFailedReason + " Contact:" + Contact + " Reason:" + Reason + " ST:" + Type + " I:" + InteractionID + " S:" + Session.SessionID + " SR:" + (Service != null ? Service.ServiceID : -1) + " CSITE:" + CallSiteID;
        }
    }

    /// <summary>
    /// Value for an abandoned session, with its type, outcome reason and the call operation time
    /// alongside the base event time.
    /// </summary>
    [Serializable()]
    public class SessionAbandonEventValue : SessionStateChangedEventValue, ISessionAbandonEventValue
    {
        private readonly OutcomeReasons outcomeReasonID;
        private readonly SessionType type;
        /// <summary>
        /// The call operation time, separate from eventDate, which goes to the base.
        /// </summary>
        private readonly DateTime utcCallOperationDate;
        public SessionAbandonEventValue(ISession session, SessionEvent _event, SessionState state, SessionType type, IService service, DateTime eventDate, DateTime utcCallOperationDate, OutcomeReasons outcomeReasonID, int callSiteID) : base(session, _event, state, service, eventDate, callSiteID)
        {
            this.type = type;
            this.utcCallOperationDate = utcCallOperationDate;
            this.outcomeReasonID = outcomeReasonID;
        }
        public SessionType Type => type;
        public DateTime UTCCallOperationDate => utcCallOperationDate;
        public OutcomeReasons OutcomeReasonID => outcomeReasonID;


        public override string ToString()
        {
            // Type is carried but not written here.
            return "-> SESSION ( Abandon | " + State + " ) OutcomeReason:" + OutcomeReasonID + "UTCCallOperationDate:" + utcCallOperationDate + " " + base.ToString();
        }
    }

    [Serializable()]
    public class SessionEndEventValue : SessionStateChangedEventValue, ISessionEndEventValue
    {
        public SessionEndEventValue(ISession session, SessionEvent _event, SessionState state, IService service, DateTime eventDate, int callSiteID) : base(session, _event, state, service, eventDate, callSiteID) { }

        public override string ToString()
        {
            // The label is fixed text, and this override never writes the held State. A value
            // built with any state still logs "( End | Assigned )".
            return "-> SESSION ( End | Assigned ) " + base.ToString();
        }
    }

    [Serializable()]
    public class SessionTerminateEventValue : SessionStateChangedEventValue, ISessionTerminateEventValue
    {
        public SessionTerminateEventValue(ISession session, SessionEvent _event, SessionState state, IService service, DateTime eventDate, int callSiteID) : base (session, _event, state, service, eventDate, callSiteID) { }

        public override string ToString()
        {
            // Likewise, the state passed in does not appear in this override's own text.
            return "-> SESSION ( Terminate | Terminate ) " + base.ToString();
        }
    }


    /// <summary>
    /// Value for a predictive start, naming the interaction and the call operation time.
    /// </summary>
    [Serializable()]
    public class SessionPredictiveStartEventValue : SessionStateChangedEventValue, ISessionPredictiveStartEventValue
    {
        private readonly int interactionID;
        /// <summary>
        /// Kept apart from eventDate, which the constructor passes to the base.
        /// </summary>
        private readonly DateTime utcCallOperationDate;
        public SessionPredictiveStartEventValue(ISession session, SessionEvent _event, SessionState state, int interactionID, IService service, DateTime eventDate, DateTime utcCallOperationDate, int callSiteID) : base (session, _event, state, service, eventDate, callSiteID)
        {
            this.interactionID = interactionID;
            this.utcCallOperationDate = utcCallOperationDate;
        }
        public int InteractionID => interactionID;
        public DateTime UTCCallOperationDate => utcCallOperationDate;

        public override string ToString()
        {
            return "-> SESSION ( PredictiveStart | " + State + " ) I:" + InteractionID + " UTCCallOperationDate:" + UTCCallOperationDate + " " + base.ToString();
        }
    }

    [Serializable()]
    public class SessionPredictiveParkedEventValue : SessionStateChangedEventValue, ISessionPredictiveParkedEventValue
    {
        public SessionPredictiveParkedEventValue(ISession session, SessionEvent _event, SessionState state, IService service, DateTime eventDate, int callSiteID) : base (session, _event, state, service, eventDate, callSiteID) { }

        public override string ToString()
        {
            return "-> SESSION ( PredictiveParked | " + State + " ) " + base.ToString();
        }
    }

    /// <summary>
    /// Value for a change of business outcome, recording the new and previous outcome and the agent
    /// involved.
    /// </summary>
    [Serializable()]
    public class SessionBusinessOutcomeEventValue : SessionStateChangedEventValue, ISessionBusinessOutcomeEventValue
    {
        private readonly int businessOutcome;
        private readonly int previousBusinessOutcome;
        /// <summary>
        /// The parameter named agentID is an IAgent and is stored whole as Agent.
        /// </summary>
        public SessionBusinessOutcomeEventValue(ISession session, SessionEvent _event, SessionState state, int businessOutcome, IAgent agentID, IService service, DateTime eventDate, int callSiteID, int previousBusinessOutcome) : base(session, _event, state, service, eventDate, callSiteID)
        {
            this.businessOutcome = businessOutcome;
            Agent = agentID;
            this.previousBusinessOutcome = previousBusinessOutcome;
        }
        public int BusinessOutcome => businessOutcome;

        public IAgent Agent { get; private set; }

        public int PreviousBusinessOutcome => previousBusinessOutcome;

        public override string ToString()
        {
            return "-> SESSION ( BusinessOutcome | " + State + " ) BusinessOutcome:" + BusinessOutcome + " PreviousBusinessOutcome:" + ((previousBusinessOutcome == -1) ? "<none>" : previousBusinessOutcome.ToString()) + " " + base.ToString();
        }
    }

    /// <summary>
    /// Value for a session's contact being identified, holding a ContactIdentifier rather than a
    /// string.
    /// </summary>
    [Serializable()]
    public class SessionContactIDEventValue : SessionStateChangedEventValue, ISessionContactIDEventValue
    {
        private readonly ContactIdentifier contact;
        public SessionContactIDEventValue(ISession session, SessionEvent _event, SessionState state, ContactIdentifier contact, IService service, DateTime eventDate, int callSiteID) : base(session, _event, state, service, eventDate, callSiteID)
        {
            this.contact = contact;
        }

        public ContactIdentifier Contact => contact;

        public override string ToString()
        {
            // The contact is written through its own ToString with no label in front of it; a null
            // reference adds nothing.
            return "-> SESSION ( ContactID | " + State + " ) " + contact + " " + base.ToString();
        }
    }
    
    /// <summary>
    /// The shelve and unshelve values add no fields; the direction lives only in the class and its
    /// label.
    /// </summary>
    [Serializable()]
    public class SessionShelvedEventValue : SessionStateChangedEventValue, ISessionShelvedEventValue
    {
        public SessionShelvedEventValue(ISession session, SessionEvent _event, SessionState state, IService service, DateTime eventDate, int callSiteID) : base(session, _event, state, service, eventDate, callSiteID) { }

        public override string ToString()
        {
            return "-> SESSION ( Shelve | " + State + " ) " + base.ToString();
        }
    }

    [Serializable()]
    public class SessionUnshelvedEventValue : SessionStateChangedEventValue, ISessionUnshelvedEventValue
    {
        public SessionUnshelvedEventValue(ISession session, SessionEvent _event, SessionState state, IService service, DateTime eventDate, int callSiteID) : base(session, _event, state, service, eventDate, callSiteID) { }

        public override string ToString()
        {
            return "-> SESSION ( Unshelve | " + State + " ) " + base.ToString();
        }
    }
}
