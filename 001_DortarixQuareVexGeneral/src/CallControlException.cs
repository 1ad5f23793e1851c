/*
 * Defines a serializable call-control exception that carries an error category from a fixed enum
 * and an integer severity. Constructors that take only a message set severity to -1 through
 * SetDefaults and leave the type at its default, the first member RadVision (value 0).
 * Serialization writes "_type" and "_severity" after the base data, and the deserializing
 * constructor reads both back as Int32. ToString reports only the type name, so the message, inner
 * exception and stack trace do not appear in that text.
 */
using System;
using System.Runtime.Serialization;

namespace Dortarix.QuareVex.General
{
	[Serializable]
	public class CallControlException : SIPCCBaseException
	{
		#region Exception Type

		/// <summary>
		/// Serialized instances hold these members as their integer values, so inserting or
		/// reordering members changes the meaning of data already written.
		/// </summary>
		public enum ExceptionType
		{
			RadVision,
			Back2BackOutOfMemory,
			SwitchingInvalidState,
			SwitchingInternalAnswerTimeout,
			SwitchingNoAnswer,
			SwitchingInvalidNumber,
			SwitchingBusy,
			SwitchingRemoteAnswerTimeout,
			SwitchingMediaTimeout,
			SwitchingConferenceTimeout,
			SwitchingListenTimeout,
			SwitchingRecordingTimeout,
			SwitchingReconnectTimeout,
			SwitchingAcceptTimeout,
			SwitchingReferTimeout,
			SwitchingCallDisconnected,
			SwitchingCallRejected,
			SwitchingMediaError,
			SwitchingConferenceError,
			SwitchingListenError,
			SwitchingRecordingError,
			SwitchingReconnectRejected,
			CallControlInvalidState,
			CallControlDeviceAlreadyRegisted,
			CallControlDeviceNotRegisted,
			CallControlInvalidSIPAddress,
			CallControlInvalidSIPAddressList,
			CallControlSystemUnavailable,
			CallControlOperationCancelled,
			CallControlOperationCancelledBefore,
			CallControlItselfDial,
			CallControlDeviceBusy,
			CallControlNoAnswerOrBusy,
			CallControlRecycling,
			CallControlCallDestroyed,
			CallControlOperationNotAllowed,
			OutboundRemoteNoAnswer,
			OutboundRemoteBusy,
			OutboundInvalidNumber,
			OutboundServiceUnavailable,
			OutboundVoiceMail,
			OutboundNotReachable,
			OutboundUnconditional,
			CallControlUnknown,
			CallControlInstanceNotRunning,
			CallControlCallNoLongerExists,
			CallControlBandwidthExceeded,
			CallControlUnsupportedIMCall,
            CallControlChargingNumberRequired,
            CallControlBandwidthWarning,
            CallControlInAnnihilationProcess,
            CallControlFaxDetected,
            CallControlOperationsOverload,
            CallControlPredictiveAlreadyConnected,
            OutboundRemoteError,
            CallControlControlAgentsLogged,
            CallControlNoIVRChannels,
            CallControlControlIVRChannels,
            CallControlMediaServersAtFullCapacity,
            CallControlConferenceServersAtFullCapacity,
            CallControlRecordingServersAtFullCapacity,
            CallControlListeningServersAtFullCapacity,
            CallControlInvalidSiteConfiguration
		}
		#endregion

		protected ExceptionType type;
		/// <summary>
		/// Holds -1 whenever the caller gives no severity, through SetDefaults or the one-argument
		/// type constructor.
		/// </summary>
		protected int severity;
		
		public ExceptionType Type
		{
			get { return this.type; }
			set { this.type = value; }
		}

		public int Severity
		{
			get { return severity; }
			set { severity = value; }
		}
		
		public CallControlException() : base()
		{
			this.SetDefaults();
		}

		public CallControlException(string message) : base(message)
		{
			this.SetDefaults();
		}

		public CallControlException(string message, Exception inner) : base(message, inner)
		{
			this.SetDefaults();
		}

		public CallControlException(SerializationInfo info, StreamingContext context) : base(info, context) 
		{
			// The enum written by GetObjectData is read back through GetInt32, so the stored value
			// must stay convertible to Int32.
			this.type = (ExceptionType)info.GetInt32("_type");
            this.severity = info.GetInt32("_severity");
		}

		/// <summary>
		/// Passes -1 so that a type-only exception gets the same severity as one created with only
		/// a message.
		/// </summary>
		public CallControlException(ExceptionType type) : this(type, -1) { }

		/// <summary>
		/// This constructor calls the parameterless base constructor, so the exception has no
		/// custom message.
		/// </summary>
		public CallControlException(ExceptionType type, int severity)
		{
			this.type = type;
            this.severity = severity;
		}


        private void SetDefaults()
        {
            this.severity = -1;
        }

        
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            // The base data is written first, so the serialized form contains the message and
            // stack fields as well as the two added values.
            base.GetObjectData(info, context);
            info.AddValue("_type", this.type);
            info.AddValue("_severity", this.severity);
        }

        public override string ToString()
        {
            // For example, a SwitchingBusy exception yields "CallControlException:SwitchingBusy"
            // whatever message it was built with.
            return "CallControlException:" + this.type.ToString();
        }

	}
}
