using System;
using System.Runtime.Serialization;

namespace Dortarix.QuareVex.General
{
	/// <summary>
	/// The Server Manager Exception.
	/// </summary>
	[Serializable()]
	public class ServerManagerException : SIPCCBaseException
	{
		/// <summary>
		/// Initializes a new instance of the <see cref="Dortarix.QuareVex.General.ServerManagerException"/> class.
		/// </summary>
		public ServerManagerException()
			: base()
		{
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="Dortarix.QuareVex.General.ServerManagerException"/> class.
		/// </summary>
		/// <param name="message">The exception message.</param>
		public ServerManagerException(string message)
			: base(message)
		{
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="Dortarix.QuareVex.General.ServerManagerException"/> class.
		/// </summary>
		/// <param name="message">The exception message.</param>
		/// <param name="inner">The original exception.</param>
		public ServerManagerException(string message, Exception inner)
			: base(message, inner)
		{
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="Dortarix.QuareVex.General.ServerManagerException"/> class.
		/// </summary>
		/// <param name="info">The serialization information.</param>
		/// <param name="context">The streaming context.</param>
		public ServerManagerException(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
			// Reads back the kind that GetObjectData writes under "_type", so the key must match
			// there. The kind travels as its integer value. Reordering ServerManagerExceptionType
			// therefore changes the kind that a process built with a different member order reads.
			type = (ServerManagerExceptionType)info.GetInt32("_type");
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="Dortarix.QuareVex.General.ServerManagerException"/> class.
		/// </summary>
		/// <param name="type">The exception type.</param>
		public ServerManagerException(ServerManagerExceptionType type)
			: this(type, "ServerManagerException:" + type.ToString())
		{
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="Dortarix.QuareVex.General.ServerManagerException"/> class.
		/// </summary>
		/// <param name="type">The exception type.</param>
		/// <param name="message">The exception message.</param>
		public ServerManagerException(ServerManagerExceptionType type, string message)
			: base(message)
		{
			this.type = type;
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="Dortarix.QuareVex.General.ServerManagerException"/> class.
		/// </summary>
		/// <param name="type">The exception type.</param>
		/// <param name="message">The exception message.</param>
		/// <param name="inner">The original exception.</param>
		public ServerManagerException(ServerManagerExceptionType type, string message, Exception inner)
			: base(message, inner)
		{
			this.type = type;
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="Dortarix.QuareVex.General.ServerManagerException"/> class.
		/// </summary>
		/// <param name="type">The exception type.</param>
		/// <param name="inner">The original exception.</param>
		public ServerManagerException(ServerManagerExceptionType type, Exception inner)
			: this(type, "ServerManagerException:" + type.ToString(), inner)
		{
		}

		/// <summary>
		/// Gets the exception type.
		/// </summary>
		public ServerManagerExceptionType Type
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
			// The base data is written first, so the message, inner exception and stack trace are
			// carried along with the kind.
			base.GetObjectData(info, context);
			info.AddValue("_type", type);
		}

		/// <summary>
		/// Creates and returns a string representation of the current exception.
		/// </summary>
		/// <returns>A string representation of the current exception.</returns>
		public override string ToString()
		{
			// Only the kind is printed, for example "ServerManagerException:" followed by the
			// member name. The message, inner exception and stack trace are left out.
			return "ServerManagerException:" + type.ToString();
		}

		/// <summary>
		/// The parameterless, message-only and message-with-inner constructors never set this
		/// field. Type then reports whichever ServerManagerExceptionType member has the value zero.
		/// </summary>
		private ServerManagerExceptionType type;
	}
}
