using System;
using System.Runtime.Serialization;

namespace Dortarix.QuareVex.General
{
	/// <summary>
	/// The Email Control Exception.
	/// </summary>
	[Serializable()]
	public class MailControlException : SIPCCBaseException
	{
		/// <summary>
		/// The exception type.
		/// </summary>
		public enum ExceptionType
		{
			EmailAcceptTimeout,
			EmailNotSent,
			EmailAgentReject,
			EmailInvalidState,
			EmailNotFound,
			EmailAttachmentNotFound,
			DefaultMailboxConnectionError,
			DefaultMailboxUndefined,
			ServiceMailboxConnectionError,
			OperationFailed
		}

		/// <summary>
		/// Protected and publicly settable, so the kind can change after construction. Whatever
		/// value it holds at serialization time is the one that travels.
		/// </summary>
		protected ExceptionType type;

		/// <summary>
		/// Gets or sets the exception type.
		/// </summary>
		public ExceptionType Type
		{
			get
			{
				return type;
			}
			set
			{
				type = value;
			}
		}

		/// <summary>
		/// Serialized under "email". The object behind IMessage must itself be serializable, or
		/// serializing the exception fails. A null email round-trips as null.
		/// </summary>
		protected IMessage email;

		/// <summary>
		/// Gets the email.
		/// </summary>
		public IMessage Email
		{
			get
			{
				return email;
			}
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="Dortarix.QuareVex.General.MailControlException"/> class.
		/// </summary>
		public MailControlException()
			: base()
		{
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="Dortarix.QuareVex.General.MailControlException"/> class.
		/// </summary>
		/// <param name="type">The exception type.</param>
		public MailControlException(MailControlException.ExceptionType type)
			: base("MailControlException:" + type.ToString()) 
		{
			// The message becomes, for example, "MailControlException:EmailNotFound".
			this.type = type;
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="Dortarix.QuareVex.General.MailControlException"/> class.
		/// </summary>
		/// <param name="message">The exception message.</param>
		public MailControlException(string message)
			: base(message) 
		{ }

		/// <summary>
		/// Initializes a new instance of the <see cref="Dortarix.QuareVex.General.MailControlException"/> class.
		/// </summary>
		/// <param name="message">The exception message.</param>
		/// <param name="inner">The original exception.</param>
		public MailControlException(string message, Exception inner)
			: base(message, inner)
		{
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="Dortarix.QuareVex.General.MailControlException"/> class.
		/// </summary>
		/// <param name="info">The serialization information.</param>
		/// <param name="context">The streaming context.</param>
		public MailControlException(SerializationInfo info, StreamingContext context)
			: base(info, context) 
		{
			type = (ExceptionType)info.GetInt32("_type");
			// The keys "_type" and "email" must match the ones GetObjectData writes.
			email = (IMessage)info.GetValue("email", typeof(IMessage));
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="Dortarix.QuareVex.General.MailControlException"/> class.
		/// </summary>
		/// <param name="type">The exception type.</param>
		/// <param name="email">The email where the exception occured.</param>
		public MailControlException(ExceptionType type, IMessage email) 
		{
			// No message text reaches the base here; only Type and ToString show the kind.
			this.type = type;
			this.email = email;
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="Dortarix.QuareVex.General.MailControlException"/> class.
		/// </summary>
		/// <param name="type">The exception type.</param>
		/// <param name="email">The email where the exception occured.</param>
		/// <param name="message">The exception message.</param>
		public MailControlException(MailControlException.ExceptionType type, IMessage email, string message)
			: base(message) 
		{
			this.type = type;
			this.email = email;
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
			info.AddValue("email", email);
		}

		/// <summary>
		/// Creates and returns a string representation of the current exception.
		/// </summary>
		/// <returns>A string representation of the current exception.</returns>
		public override string ToString() 
		{
			// The email, message and stack trace are left out.
			return "MailControlException:" + type.ToString();
		}
  }
}
