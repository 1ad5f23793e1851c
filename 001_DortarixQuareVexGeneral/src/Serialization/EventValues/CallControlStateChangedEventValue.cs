/*
 * Holds the call-control event values. A base class carries the call state, a flags attribute,
 * call data, permissions, the call and an external context. Each subclass covers one kind of event
 * and adds its own fields, such as SIP call IDs, outcome reasons or recording file lists. Every
 * subclass constructor forwards the six shared arguments to the base constructor unchanged and
 * then stores its extras, which stay fixed unless a public setter is shown. AttributeToString
 * turns the attribute flags into readable text. A separate phone-operation request value sits
 * outside this hierarchy.
 */
using System;

namespace Dortarix.QuareVex.General.Serialization.EventValues
{
	[Serializable]
	public class CallControlStateChangedEventValue : CommonEventValue, ICallControlStateChangedEventValue
	{
		/// <summary>
		/// The fields are protected so subclasses can read them directly. sipAddress is not set by
		/// the constructor and stays null until SIPAddress is assigned.
		/// </summary>
		protected ICall call;
		protected ICallData callData;
		protected NotificationCallState callState;
		protected ICanDo canDo;
		protected int externalContext;
		protected string sipAddress;
		protected NotificationStateAttribute stateAttribute;

        /// <summary>
        /// Stores the arguments as given without checks, so null call data, permissions or call
        /// pass straight through to the getters.
        /// </summary>
        public CallControlStateChangedEventValue(NotificationCallState callState, NotificationStateAttribute stateAttribute, ICallData callData, ICanDo canDo, ICall call, int externalContext)
		{
			this.callState = callState;
			this.stateAttribute = stateAttribute;
			this.callData = callData;
			this.canDo = canDo;
			this.call = call;
			this.externalContext = externalContext;
		}

		public NotificationCallState State
		{
			get { return callState; }
		}

		public NotificationStateAttribute Attribute
		{
			get { return stateAttribute; }
		}

		public ICallData CallData
		{
			get { return callData; }
		}

		public ICanDo CanDo
		{
			get { return canDo; }
		}

		/// <summary>
		/// Call, SIPAddress and ExternalContext have setters and can change after construction,
		/// while the state, attribute, call data and permissions cannot.
		/// </summary>
		public ICall Call
		{
			get { return call; }
			set { call = value; }
		}

		public string SIPAddress
		{
			get { return sipAddress; }
			set { sipAddress = value; }
		}

		public int ExternalContext
		{
			get { return externalContext; }
			set { externalContext = value; }
		}

		/// <summary>
		/// Tests each listed flag with (flag &amp; attribute) == flag, so a member made of several
		/// bits appears only when all of its bits are set. Names are appended in this fixed order,
		/// not in bit order. For example, Hold | Local gives "( Hold Local )", no flags give "( )",
		/// and bits not listed here are left out. A listed member whose value is zero passes the
		/// test for every input.
		/// </summary>
		public string AttributeToString()
		{
			string s = "(";
			if (( NotificationStateAttribute.Conference & stateAttribute ) == NotificationStateAttribute.Conference)
			{
				s += " Conference";
			}
			if (( NotificationStateAttribute.Hold & stateAttribute ) == NotificationStateAttribute.Hold)
			{
				s += " Hold";
			}
			if (( NotificationStateAttribute.RingBack & stateAttribute ) == NotificationStateAttribute.RingBack)
			{
				s += " RingBack";
			}
			if (( NotificationStateAttribute.Transfer & stateAttribute ) == NotificationStateAttribute.Transfer)
			{
				s += " Transfer";
			}
			if (( NotificationStateAttribute.Extending & stateAttribute ) == NotificationStateAttribute.Extending)
			{
				s += " Extending";
			}
			if (( NotificationStateAttribute.Disconnect & stateAttribute ) == NotificationStateAttribute.Disconnect)
			{
				s += " Disconnect";
			}
			if (( NotificationStateAttribute.Park & stateAttribute ) == NotificationStateAttribute.Park)
			{
				s += " Park";
			}
			if (( NotificationStateAttribute.Local & stateAttribute ) == NotificationStateAttribute.Local)
			{
				s += " Local";
			}
			if (( NotificationStateAttribute.Remote & stateAttribute ) == NotificationStateAttribute.Remote)
			{
				s += " Remote";
			}
			if (( NotificationStateAttribute.Destroyed & stateAttribute ) == NotificationStateAttribute.Destroyed)
			{
				s += " Destroyed";
			}
			if (( NotificationStateAttribute.Alternated & stateAttribute ) == NotificationStateAttribute.Alternated)
			{
				s += " Alternated";
			}
			if (( NotificationStateAttribute.TransferOut & stateAttribute ) == NotificationStateAttribute.TransferOut)
			{
				s += " TransferOut";
			}
			if (( NotificationStateAttribute.Help & stateAttribute ) == NotificationStateAttribute.Help)
			{
				s += " Help";
			}
			if (( NotificationStateAttribute.Listening & stateAttribute ) == NotificationStateAttribute.Listening)
			{
				s += " Listening";
			}
			if (( NotificationStateAttribute.Recording & stateAttribute ) == NotificationStateAttribute.Recording)
			{
				s += " Recording";
			}
			if (( NotificationStateAttribute.DoubleHold & stateAttribute ) == NotificationStateAttribute.DoubleHold)
			{
				s += " DoubleHold";
			}
			if (( NotificationStateAttribute.Shelved & stateAttribute ) == NotificationStateAttribute.Shelved)
			{
				s += " Shelved";
			}
			if (( NotificationStateAttribute.RecordFail & stateAttribute ) == NotificationStateAttribute.RecordFail)
			{
				s += " RecordFail";
			}
			if (( NotificationStateAttribute.HoldAbandoned & stateAttribute ) == NotificationStateAttribute.HoldAbandoned)
			{
				s += " HoldAbandoned";
			}
			s += " )";
			return s;
		}
	}

	[Serializable]
	public class CallControlRoutingEventValue : CallControlStateChangedEventValue, ICallControlRoutingEventValue
	{
		private readonly string remoteSIPCallID;
		private readonly string sipData;

		public CallControlRoutingEventValue(NotificationCallState callState, NotificationStateAttribute stateAttribute, ICallData callData, ICanDo canDo, ICall call, string remoteSIPCallID, string sipData,
			int externalContext) : base(callState, stateAttribute, callData, canDo, call, externalContext)
		{
			this.remoteSIPCallID = remoteSIPCallID;
			this.sipData = sipData;
		}

		public string RemoteSIPCallID
		{
			get { return remoteSIPCallID; }
		}

		public string SIPData
		{
			get { return sipData; }
		}
	}

	[Serializable]
	public class CallControlRouteEndEventValue : CallControlStateChangedEventValue, ICallControlRouteEndEventValue
	{
		public CallControlRouteEndEventValue(NotificationCallState callState, NotificationStateAttribute stateAttribute, ICallData callData, ICanDo canDo, ICall call, bool iFinalSegment,
			string inRecordFileNameList, int externalContext) : base(callState, stateAttribute, callData, canDo, call, externalContext)
		{
			FinalSegment = iFinalSegment;
			RecordFileNameList = inRecordFileNameList;
		}

		public bool FinalSegment { get; private set; }

		public string RecordFileNameList { get; private set; }
	}

	[Serializable]
	public class CallControlPredictiveStartEventValue : CallControlStateChangedEventValue, ICallControlPredictiveStartEventValue
	{
		private readonly string remoteSIPCallID;

		public CallControlPredictiveStartEventValue(NotificationCallState callState, NotificationStateAttribute stateAttribute, ICallData callData, ICanDo canDo, ICall call, string remoteSIPCallID,
			int externalContext) : base(callState, stateAttribute, callData, canDo, call, externalContext)
		{
			this.remoteSIPCallID = remoteSIPCallID;
		}

		public string RemoteSIPCallID
		{
			get { return remoteSIPCallID; }
		}
	}

	[Serializable]
	public class CallControlPredictiveWaitingEventValue : CallControlStateChangedEventValue, ICallControlPredictiveWaitingEventValue
	{
		public CallControlPredictiveWaitingEventValue(NotificationCallState callState, NotificationStateAttribute stateAttribute, ICallData callData, ICanDo canDo, ICall call, int externalContext,
			OutcomeReasons outcomeReasonID) : base(callState, stateAttribute, callData, canDo, call, externalContext)
		{
			OutcomeReasonID = outcomeReasonID;
		}

		public OutcomeReasons OutcomeReasonID { get; private set; }
	}

	[Serializable]
	public class CallControlPredictiveEndEventValue : CallControlStateChangedEventValue, ICallControlPredictiveEndEventValue
	{
		private readonly bool finalSegment;
		private readonly OutcomeReasons outcomeReasonID;

		public CallControlPredictiveEndEventValue(NotificationCallState callState, NotificationStateAttribute stateAttribute, ICallData callData, ICanDo canDo, ICall call, OutcomeReasons outcomeReasonID,
			bool iFinalSegment, int externalContext) : base(callState, stateAttribute, callData, canDo, call, externalContext)
		{
			this.outcomeReasonID = outcomeReasonID;
			finalSegment = iFinalSegment;
		}

		public OutcomeReasons OutcomeReasonID
		{
			get { return outcomeReasonID; }
		}

		public bool FinalSegment
		{
			get { return finalSegment; }
		}
	}

	[Serializable]
	public class CallControlPredictiveDisconnectedEventValue : CallControlStateChangedEventValue, ICallControlPredictiveDisconnectedEventValue
	{
		private readonly bool finalSegment;
		private readonly int isdnReason;
		private readonly OutcomeReasons outcomeReasonID;
		private readonly int sipReason;

		public CallControlPredictiveDisconnectedEventValue(NotificationCallState callState, NotificationStateAttribute stateAttribute, ICallData callData, ICanDo canDo, ICall call, OutcomeReasons outcomeReasonID,
			int SIPReason, int ISDNReason, bool iFinalSegment, int externalContext) : base(callState, stateAttribute, callData, canDo, call, externalContext)
		{
			this.outcomeReasonID = outcomeReasonID;
			sipReason = SIPReason;
			isdnReason = ISDNReason;
			finalSegment = iFinalSegment;
		}

		public OutcomeReasons OutcomeReasonID
		{
			get { return outcomeReasonID; }
		}

		public int SIPReason
		{
			get { return sipReason; }
		}

		public int ISDNReason
		{
			get { return isdnReason; }
		}

		public bool FinalSegment
		{
			get { return finalSegment; }
		}
	}

	[Serializable]
	public class CallControlOfferingEventValue : CallControlStateChangedEventValue, ICallControlOfferingEventValue
	{
		private readonly string localSIPCallID;
		private readonly string remoteSIPCallID;
		private readonly SessionType sessionType;
		private readonly string sipData;

		public CallControlOfferingEventValue(NotificationCallState callState, NotificationStateAttribute stateAttribute, ICallData callData, ICanDo canDo, ICall call, string remoteSIPCallID,
			string localSIPCallID, SessionType sessionType, string sipData, int externalContext) : base(callState, stateAttribute, callData, canDo, call, externalContext)
		{
			this.remoteSIPCallID = remoteSIPCallID;
			this.localSIPCallID = localSIPCallID;
			this.sessionType = sessionType;
			this.sipData = sipData;
		}

		public string RemoteSIPCallID
		{
			get { return remoteSIPCallID; }
		}

		public string LocalSIPCallID
		{
			get { return localSIPCallID; }
		}

		public SessionType SessionType
		{
			get { return sessionType; }
		}

		public string SIPData
		{
			get { return sipData; }
		}
	}

	[Serializable]
	public class CallControlInvitingEventValue : CallControlStateChangedEventValue, ICallControlInvitingEventValue
	{
		private readonly string localSIPCallID;
		private readonly string remoteSIPCallID;
		private readonly SessionType sessionType;

		public CallControlInvitingEventValue(NotificationCallState callState, NotificationStateAttribute stateAttribute, ICallData callData, ICanDo canDo, ICall call, string remoteSIPCallID,
			string localSIPCallID, SessionType sessionType, int externalContext) : base(callState, stateAttribute, callData, canDo, call, externalContext)
		{
			this.remoteSIPCallID = remoteSIPCallID;
			this.localSIPCallID = localSIPCallID;
			this.sessionType = sessionType;
		}

		public string RemoteSIPCallID
		{
			get { return remoteSIPCallID; }
		}

		public string LocalSIPCallID
		{
			get { return localSIPCallID; }
		}

		public SessionType SessionType
		{
			get { return sessionType; }
		}
	}

	[Serializable]
	public class CallControlConnectedEventValue : CallControlStateChangedEventValue, ICallControlConnectedEventValue
	{
		private readonly string listenerSIPAddress;

		public CallControlConnectedEventValue(NotificationCallState callState, NotificationStateAttribute stateAttribute, ICallData callData, ICanDo canDo, ICall call, int externalContext,
			string lastListenerSIPAddress) : base(callState, stateAttribute, callData, canDo, call, externalContext)
		{
			listenerSIPAddress = lastListenerSIPAddress;
		}

		public string ListenerSIPAddress
		{
			get { return listenerSIPAddress; }
		}
	}

	[Serializable]
	public class CallControlHeldEventValue : CallControlStateChangedEventValue, ICallControlHeldEventValue
	{
		private readonly string extendingSIPAddress;

		public CallControlHeldEventValue(NotificationCallState callState, NotificationStateAttribute stateAttribute, ICallData callData, ICanDo canDo, ICall call, string extendingSIPAddress,
			int externalContext) : base(callState, stateAttribute, callData, canDo, call, externalContext)
		{
			this.extendingSIPAddress = extendingSIPAddress;
		}

		public string ExtendingSIPAddress
		{
			get { return extendingSIPAddress; }
		}
	}

	[Serializable]
	public class CallControlDisconnectedEventValue : CallControlStateChangedEventValue, ICallControlDisconnectedEventValue
	{
		public CallControlDisconnectedEventValue(NotificationCallState callState, NotificationStateAttribute stateAttribute, ICallData callData, ICanDo canDo, ICall call, OutcomeReasons outcomeReasonID,
			int SIPReason, int ISDNReason, string localSIPCallID, bool iFinalSegment, string inRecordFileNameList, int agentSiteID, int externalContext, string extendingSIPAddress) : base(callState,
			stateAttribute,
			callData, canDo, call, externalContext)
		{
			OutcomeReasonID = outcomeReasonID;
			// The this. qualifier is needed because the parameters SIPReason and ISDNReason share
			// the property names. Without it, each parameter would be assigned to itself and the
			// properties would stay 0.
			this.SIPReason = SIPReason;
			this.ISDNReason = ISDNReason;
			LocalSIPCallID = localSIPCallID;
			FinalSegment = iFinalSegment;
			RecordFileNameList = inRecordFileNameList;
			AgentSiteID = agentSiteID;
			ExtendingSIPAddress = extendingSIPAddress;
		}

		/// <summary>
		/// Not set by the constructor, so it is false until a caller assigns it.
		/// </summary>
		public bool IsBlindTransfer { get; set; }

		public OutcomeReasons OutcomeReasonID { get; private set; }

		public int SIPReason { get; private set; }

		public int ISDNReason { get; private set; }

		public string LocalSIPCallID { get; private set; }

		public bool FinalSegment { get; private set; }

		public string RecordFileNameList { get; private set; }

		public int AgentSiteID { get; private set; }

		public string ExtendingSIPAddress { get; private set; }
	}

	[Serializable]
	public class CallControlRecycledEventValue : CallControlStateChangedEventValue, ICallControlRecycledEventValue
	{
		private readonly string localSIPCallID;

		public CallControlRecycledEventValue(NotificationCallState callState, NotificationStateAttribute stateAttribute, ICallData callData, ICanDo canDo, ICall call, string localSIPCallID,
			int externalContext) : base(callState, stateAttribute, callData, canDo, call, externalContext)
		{
			this.localSIPCallID = localSIPCallID;
		}

		public string LocalSIPCallID
		{
			get { return localSIPCallID; }
		}
	}

	[Serializable]
	public class CallControlPhoneOperationRequestedEventValue : ICallControlPhoneOperationRequestedEventValue
	{
		public CallControlPhoneOperationRequestedEventValue(ICall call, CanDoOperationType operationType, string destination)
		{
			Call = call;
			OperationType = operationType;
			Destination = destination;
		}

		public ICall Call { get; private set; }

		public CanDoOperationType OperationType { get; private set; }

		public string Destination { get; private set; }
	}
}
