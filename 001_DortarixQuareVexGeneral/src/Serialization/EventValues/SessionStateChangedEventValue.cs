/*
 * Holds session lifecycle event values. A base class records the session, event, state, service
 * and call site ID. Each subclass covers one session event, such as create, distribute, cancel
 * distribution, assign service, enqueue, dequeue or assign agent, and adds its own data. Subclass
 * constructors chain to the dated base constructor, which runs the undated one and then assigns
 * the date to UTCOperationDate. ToString overrides layer their text: a subclass prefix, then this
 * base's session, service and site text, then the text of CommonEventValue. The enqueue and
 * dequeue values keep the base ToString.
 */
using System;

namespace Dortarix.QuareVex.General.Serialization.EventValues
{
	[Serializable]
	public class SessionStateChangedEventValue : CommonEventValue, ISessionStateChangedEventValue
	{
		private readonly SessionEvent _event;
		private readonly int callSiteID;
		private readonly IService service;
		private readonly ISession session;
		private readonly SessionState state;

		/// <summary>
		/// Leaves UTCOperationDate as the base class sets it; only the second constructor assigns a
		/// date.
		/// </summary>
		public SessionStateChangedEventValue(ISession session, SessionEvent _event, SessionState state, IService service, int callSiteID)
		{
			this.session = session;
			this._event = _event;
			this.state = state;
			this.service = service;
			this.callSiteID = callSiteID;
		}

		/// <summary>
		/// Chains to the undated constructor first, so the date is assigned after all fields are
		/// stored.
		/// </summary>
		public SessionStateChangedEventValue(ISession session, SessionEvent _event, SessionState state, IService service, DateTime eventDate, int callSiteID) : this(session, _event, state, service, callSiteID)
		{
			UTCOperationDate = eventDate;
		}

		public ISession Session
		{
			get { return session; }
		}

		public SessionEvent Event
		{
			get { return _event; }
		}

		public SessionState State
		{
			get { return state; }
		}

		public IService Service
		{
			get { return service; }
		}

		public int CallSiteID
		{
			get { return callSiteID; }
		}

		public override string ToString()
		{
			// Service may be null and prints as SR:-1, but Session must be non-null because it is
			// dereferenced directly. For example, session 12 with no service on site 3 gives "S:12
			// SR:-1 CSITE:3 " followed by the base text.
			return "S:" + Session.SessionID + " SR:" + ( service != null ? service.ServiceID : -1 ) + " CSITE:" + CallSiteID + " " + base.ToString();
		}
	}

	[Serializable]
	public class SessionCreateEventValue : SessionStateChangedEventValue, ISessionCreateEventValue
	{
		private readonly ContactIdentifier contact;
		private readonly bool distribute;
		private readonly string from;
		private readonly string fromAddress;
		private readonly string fromDisplayName;
		private readonly int interactionID;
		private readonly InteractionMediaType interactionMediaType;
		private readonly IAgent preferredAgent;
		private readonly string sni;
		private readonly string to;
		private readonly string toAddress;
		private readonly string toDisplayName;
		private readonly SessionType type;

		/// <summary>
		/// A shorter overload that passes null for fromAddress, fromDisplayName, toAddress and
		/// toDisplayName, keeping only the plain from and to strings.
		/// </summary>
		public SessionCreateEventValue(ISession session, SessionEvent _event, SessionState state, int interactionID, ContactIdentifier contact, SessionType type, IService service, DateTime eventDate,
			int callSiteID, string sni, bool distribute, string from, string to, InteractionMediaType interactionMediaType, IAgent preferredAgent) : this(session, _event, state, interactionID, contact, type,
			service, eventDate, callSiteID, sni, distribute, from, null, null, to, null, null,
			interactionMediaType, preferredAgent)
		{
		}

		public SessionCreateEventValue(ISession session, SessionEvent _event, SessionState state, int interactionID, ContactIdentifier contact, SessionType type, IService service, DateTime eventDate,
			int callSiteID, string sni, bool distribute, string from, string fromAddress, string fromDisplayName, string to, string toAddress, string toDisplayName, InteractionMediaType interactionMediaType,
			IAgent preferredAgent) : base(session, _event, state, service, eventDate, callSiteID)
		{
			this.interactionID = interactionID;
			this.contact = contact;
			this.type = type;
			this.sni = sni;
			this.distribute = distribute;
			this.from = from;
			this.fromAddress = fromAddress;
			this.fromDisplayName = fromDisplayName;
			this.to = to;
			this.toAddress = toAddress;
			this.toDisplayName = toDisplayName;
			this.interactionMediaType = interactionMediaType;
			this.preferredAgent = preferredAgent;
		}

		public int InteractionID
		{
			get { return interactionID; }
		}

		public ContactIdentifier Contact
		{
			get { return contact; }
		}

		public SessionType Type
		{
			get { return type; }
		}

		public string SNI
		{
			get { return sni; }
		}

		public bool Distribute
		{
			get { return distribute; }
		}

		public string From
		{
			get { return from; }
		}

		public string FromAddress
		{
			get { return fromAddress; }
		}

		public string FromDisplayName
		{
			get { return fromDisplayName; }
		}

		public string To
		{
			get { return to; }
		}

		public string ToAddress
		{
			get { return toAddress; }
		}

		public string ToDisplayName
		{
			get { return toDisplayName; }
		}

		public InteractionMediaType InteractionMediaType
		{
			get { return interactionMediaType; }
		}

		public IAgent PreferredAgent
		{
			get { return preferredAgent; }
		}

		public override string ToString()
		{
			// The contact prints through its own ToString, null strings print as empty text, and a
			// missing preferred agent prints as -1.
			return "-> SESSION ( Create | " + State + " )  ST:" + Type + " " + contact + " I:" + InteractionID + " SNI:" + sni + " Distribute:" + distribute + " From:" + from + " FromAddress:" + fromAddress +
				   " FromDisplayName:" + fromDisplayName + " To:" + to + " ToAddress:" + toAddress + " ToDisplayName:" + toDisplayName + " PreferredAgent:" + ( preferredAgent != null ? preferredAgent.AgentID : -1 ) + " " + base.ToString();
		}
	}

	[Serializable]
	public class SessionDistributeEventValue : SessionStateChangedEventValue, ISessionDistributeEventValue
	{
		private readonly string from;
		private readonly string fromAddress;
		private readonly string fromDisplayName;
		private readonly InteractionMediaType interactionMediaType;
		private readonly string to;
		private readonly string toAddress;
		private readonly string toDisplayName;
		private readonly SessionType type;

		/// <summary>
		/// Like the create overload, this fills the four address and display-name arguments with
		/// null before chaining to the full constructor.
		/// </summary>
		public SessionDistributeEventValue(ISession session, SessionEvent _event, SessionState state, string from, string to, SessionType type, InteractionMediaType interactionMediaType, IService service, IAgent preferredAgent, DateTime eventDate, int callSiteID, double priority, short listPriority, DateTime? rescheduleDate, int outcomeReasonID) : this(session, _event, state, from, null, null, to, null, null, type, interactionMediaType, service, preferredAgent, eventDate, callSiteID, priority, listPriority, rescheduleDate, outcomeReasonID)
		{
		}

		public SessionDistributeEventValue(ISession session, SessionEvent _event, SessionState state, string from, string fromAddress, string fromDisplayName, string to, string toAddress, string toDisplayName, SessionType type, InteractionMediaType interactionMediaType, IService service, IAgent preferredAgent, DateTime eventDate, int callSiteID, double priority, short listPriority, DateTime? rescheduleDate, int outcomeReasonID) : base(session, _event, state, service, eventDate, callSiteID)
		{
			this.from = from;
			this.fromAddress = fromAddress;
			this.fromDisplayName = fromDisplayName;
			this.to = to;
			this.toAddress = toAddress;
			this.toDisplayName = toDisplayName;
			this.type = type;
			this.interactionMediaType = interactionMediaType;
			PreferredAgent = preferredAgent;
			Priority = priority;
			RescheduleDate = rescheduleDate;
			ListPriority = listPriority;
			OutcomeReasonID = outcomeReasonID;
		}

		public override string ToString()
		{
			// Unlike the create value, a missing preferred agent or reschedule date prints as
			// empty text rather than -1.
			return "-> SESSION ( Distribute | " + State + " )  From/ANI:" + From + " FromAddress:" + FromAddress + " FromDisplayName:" + FromDisplayName + " To/DNIS:" + To + " ToAddress:" + ToAddress +
				   " ToDisplayName:" + ToDisplayName + " ST:" + Type + " MT:" + InteractionMediaType + " PreferredAgent:" + ( PreferredAgent != null ? PreferredAgent.AgentID.ToString() : "" ) + " RescheduleDate:" + ( RescheduleDate != null ? RescheduleDate.ToString() : "" ) + " OutcomeReasonID:" + OutcomeReasonID + " " +
				   base.ToString();
		}

		public string From
		{
			get { return from; }
		}

		public string FromAddress
		{
			get { return fromAddress; }
		}

		public string FromDisplayName
		{
			get { return fromDisplayName; }
		}

		public string To
		{
			get { return to; }
		}

		public string ToAddress
		{
			get { return toAddress; }
		}

		public string ToDisplayName
		{
			get { return toDisplayName; }
		}

		public SessionType Type
		{
			get { return type; }
		}

		public InteractionMediaType InteractionMediaType
		{
			get { return interactionMediaType; }
		}

		public IAgent PreferredAgent { get; set; }

		public DateTime? RescheduleDate { get; private set; }

		public double Priority { get; set; }

		public short ListPriority { get; set; }

		public int OutcomeReasonID { get; protected set; }
	}

	[Serializable]
	public class SessionCancelDistributionEventValue : SessionStateChangedEventValue, ISessionCancelDistributionEventValue
	{
		public SessionCancelDistributionEventValue(ISession session, SessionEvent _event, SessionState state, SessionType type, IService service, DateTime eventDate, int callSiteID, bool rollbackContact) : base(session, _event, state, service, eventDate, callSiteID)
		{
			Type = type;
			RollbackContact = rollbackContact;
		}

		public SessionType Type { get; private set; }

		public bool RollbackContact { get; private set; }

		public override string ToString()
		{
			return "-> SESSION ( CancelDistribution | " + State + " ) ST:" + Type + " " + base.ToString();
		}
	}

	[Serializable]
	public class SessionAssignServiceEventValue : SessionStateChangedEventValue, ISessionAssignServiceEventValue
	{
		public SessionAssignServiceEventValue(ISession session, SessionEvent _event, SessionState state, IService service, DateTime eventDate, string inSNI, int callSiteID) : base(session, _event, state, service, eventDate, callSiteID)
		{
			SNI = inSNI;
		}

		public string SNI { get; private set; }

		public override string ToString()
		{
			// A null SNI prints as the literal text NULL, so it can be told apart from an empty
			// string.
			return "-> SESSION ( AssignService | " + State + " ) SNI:" + ( SNI ?? "NULL" ) + " " + base.ToString();
		}
	}

	[Serializable]
	public class SessionEnqueueEventValue : SessionStateChangedEventValue, ISessionEnqueueEventValue
	{
		private readonly double enqueuePriority;
		private readonly short listPriority;
		private readonly ISessionSkillList skillDemand;

		public SessionEnqueueEventValue(ISession session, SessionEvent _event, SessionState state, IService service, IAgent agent, double enqueuePriority, short listPriority, ISessionSkillList skillDemand,
			DateTime eventDate, int callSiteID) : base(session, _event, state, service, eventDate, callSiteID)
		{
			Agent = agent;
			this.enqueuePriority = enqueuePriority;
			this.listPriority = listPriority;
			this.skillDemand = skillDemand;
		}

		public IAgent Agent { get; set; }

		public double EnqueuePriority
		{
			get { return enqueuePriority; }
		}

		public short ListPriority
		{
			get { return listPriority; }
		}

		public ISessionSkillList SkillDemand
		{
			get { return skillDemand; }
		}
	}

	[Serializable]
	public class SessionDequeueEventValue : SessionStateChangedEventValue, ISessionDequeueEventValue
	{
		public SessionDequeueEventValue(ISession session, SessionEvent _event, SessionState state, IService service, DateTime eventDate, int callSiteID) : base(session, _event, state, service,
																															  eventDate, callSiteID)
		{
		}
	}

	[Serializable]
	public class SessionAssignAgentEventValue : SessionStateChangedEventValue, ISessionAssignAgentEventValue
	{
		public SessionAssignAgentEventValue(ISession session, SessionEvent _event, SessionState state, IAgent agent, IService service, DateTime eventDate, int callSiteID,
		    IInteractionLeg interactionLeg) : base(session, _event, state, service, eventDate, callSiteID)
		{
			Agent = agent;
		    InteractionLeg = interactionLeg;
		}

		public IAgent Agent { get; set; }

        public IInteractionLeg InteractionLeg { get; private set; }

		public override string ToString()
		{
			// Agent must be non-null because it is dereferenced directly. A null InteractionLeg
			// prints -1 for both the interaction ID and the leg ID.
			return "-> SESSION ( AssignAgent | " + State + " ) A:" + Agent.AgentID + " I:"+(InteractionLeg!=null?InteractionLeg.InteractionID:-1) + "IL:" + (InteractionLeg != null ? InteractionLeg.InteractionLegID : -1) + base.ToString();
		}
	}
}
