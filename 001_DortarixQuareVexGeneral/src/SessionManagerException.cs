using System;
using System.Runtime.Serialization;

namespace Dortarix.QuareVex.General
{
	/// <summary>
	/// The Session Manager Exception.
	/// </summary>
	[Serializable()]
	public class SessionManagerException : SIPCCBaseException
	{
		/// <summary>
		/// Members cross process boundaries as integers under "_type". Inserting or reordering
		/// members shifts the meaning of every later one. SessionDeliverTimeout is value zero,
		/// which is also what Type reports when a constructor sets no kind.
		/// </summary>
		public enum ExceptionType
		{
			SessionDeliverTimeout,
			SessionDeliverSessionError,
			SessionDeliverAgentError,
			SessionDeliverSessionFatalError,
			SessionDeliverEmailNotSent,
			SessionInvalidState,
			SessionAgentAlreadyReserved,
			ServiceInvalidState,
			SessionNotFound,
			SessionOutboundInvalidDestination,
			SessionOutboundReject,
			SessionOutboundBusy,
			SessionOutboundNoAnswer,
			SessionOutboundVoiceMail,
			SessionOutboundUnconditional,
			SessionOutboundNotReachable,
			SessionInvalidDestination,
			SessionReject,
			SessionBusy,
			SessionNoAnswer,
			SessionOperationCancelled,
			OperationNotAllowed,
			OperationError,
			UnexpectedError,
			InvalidAgent,
			BandwidthExceeded,
			CallNoLongerExists,
			OperationsOverload,
			SessionOutboundRemoteError,
			NoIVRChannels,
			ControlIVRChannels,
			MediaServersAtFullCapacity,
			ConferenceServersAtFullCapacity,
			RecordingServersAtFullCapacity,
			ListeningServersAtFullCapacity,
			MailServerTemporarilyUnavailable,
			EmailNoLongerExists
		}


		/// <summary>
		/// Initializes a new instance of the <see cref="Dortarix.QuareVex.General.SessionManagerException"/> class.
		/// </summary>
		public SessionManagerException()
			: base()
		{
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="Dortarix.QuareVex.General.SessionManagerException"/> class.
		/// </summary>
		/// <param name="message">The exception message.</param>
		public SessionManagerException(string message)
			: base(message)
		{
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="Dortarix.QuareVex.General.SessionManagerException"/> class.
		/// </summary>
		/// <param name="message">The exception message.</param>
		/// <param name="inner">The original exception.</param>
		public SessionManagerException(string message, Exception inner)
			: base(message, inner)
		{
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="Dortarix.QuareVex.General.SessionManagerException"/> class.
		/// </summary>
		/// <param name="info">The serialization information.</param>
		/// <param name="context">The streaming context.</param>
		public SessionManagerException(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
			// Must read the same "_type" key that GetObjectData writes, or the kind is lost on
			// deserialization.
			type = (SessionManagerException.ExceptionType)info.GetInt32("_type");
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="Dortarix.QuareVex.General.SessionManagerException"/> class.
		/// </summary>
		/// <param name="type">The exception type.</param>
		/// <param name="message">The exception message.</param>
		public SessionManagerException(ExceptionType type, string message)
			: base(message)
		{
			this.type = type;
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="Dortarix.QuareVex.General.SessionManagerException"/> class.
		/// </summary>
		/// <param name="type">The exception type.</param>
		public SessionManagerException(ExceptionType type)
		{
			// No message is passed to the base here. The constructor that takes an inner exception
			// passes the member name as the message instead.
			this.type = type;
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="Dortarix.QuareVex.General.SessionManagerException"/> class.
		/// </summary>
		/// <param name="type">The exception type.</param>
		/// <param name="inner">The original exception.</param>
		public SessionManagerException(ExceptionType type, Exception inner)
			: base(type.ToString(), inner)
		{
			this.type = type;
		}

		/// <summary>
		/// Gets the exception type.
		/// </summary>
		public ExceptionType Type
		{
			get
			{
				return type;
			}
		}

		/// <summary>
		/// When overridden in a derived class, returns the serialization information with data about the exception.
		/// </summary>
		/// <param name="info">The serialization information.</param>
		/// <param name="context">The streaming context.</param>
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			// The base data is written first, so the message and inner exception travel with the
			// kind.
			base.GetObjectData(info, context);
			info.AddValue("_type", type);
		}

		/// <summary>
		/// Creates and returns a string representation of the current exception.
		/// </summary>
		/// <returns>A string representation of the current exception.</returns>
		public override string ToString()
		{
			// Prints only the kind, for example "SessionManagerException:SessionNotFound". The
			// message, inner exception and stack trace are omitted.
			return "SessionManagerException:" + type.ToString();
		}

		private SessionManagerException.ExceptionType type;
	}
}
