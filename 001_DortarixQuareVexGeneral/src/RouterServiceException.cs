using System;
using System.Runtime.Serialization;

namespace Dortarix.QuareVex.General
{
	/// <summary>
	/// Router Service Exception.
	/// </summary>
	[Serializable()]
	public class RouterServiceException : SIPCCBaseException
	{
		/// <summary>
		/// The exception type.
		/// </summary>
		public enum ExceptionType
		{
			/// <summary>
			/// Stored by integer value under "_type", so reordering changes the kind a receiving
			/// process sees. UnableToExecute, value zero, is what Type reports after the
			/// parameterless or message-based constructors.
			/// </summary>
			UnableToExecute,
			SystemStateSuspending,
			SystemStateShutdown,
			ServiceSuspended,
			ServiceStopped,
			DeQueueError,
			ServiceAlreadyStopped,
			NoSessionsAvailable,
			SessionNotFound
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="Dortarix.QuareVex.General.RouterServiceException"/> class.
		/// </summary>
		public RouterServiceException()
			: base()
		{
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="Dortarix.QuareVex.General.RouterServiceException"/> class.
		/// </summary>
		/// <param name="message">The exception message.</param>
		public RouterServiceException(string message)
			: base(message)
		{
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="Dortarix.QuareVex.General.RouterServiceException"/> class.
		/// </summary>
		/// <param name="message">The exception message.</param>
		/// <param name="inner">The original exception.</param>
		public RouterServiceException(string message, Exception inner)
			: base(message, inner)
		{
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="Dortarix.QuareVex.General.RouterServiceException"/> class.
		/// </summary>
		/// <param name="info">The serialization information.</param>
		/// <param name="context">The streaming context.</param>
		public RouterServiceException(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
			// The key must match the one GetObjectData writes.
			type = (RouterServiceException.ExceptionType)info.GetInt32("_type");
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="Dortarix.QuareVex.General.RouterServiceException"/> class.
		/// </summary>
		/// <param name="type">The router exception type.</param>
		public RouterServiceException(RouterServiceException.ExceptionType type)
		{
			// No message is given to the base, so Message does not mention the kind; only ToString
			// shows it.
			this.type = type;
		}

		/// <summary>
		/// Gets the exception type.
		/// </summary>
		public RouterServiceException.ExceptionType Type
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
			base.GetObjectData(info, context);
			info.AddValue("_type", type);
		}

		/// <summary>
		/// Creates and returns a string representation of the current exception.
		/// </summary>
		/// <returns>A string representation of the current exception.</returns>
		public override string ToString()
		{
			// Produces, for example, "RouterServiceException:ServiceStopped". The message and
			// stack trace are not included.
			return "RouterServiceException:" + type.ToString();
		}

		private RouterServiceException.ExceptionType type;
	}
}
