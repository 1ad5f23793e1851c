using System;
using System.Runtime.Serialization;

namespace Dortarix.QuareVex.General
{
	/// <summary>
	/// BaseService Exception.
	/// </summary>
	[Serializable()]
	public class BaseServiceException : SIPCCBaseException
	{
		/// <summary>
		/// Zero until set. The parameterless and message-based constructors leave Type at whichever
		/// BaseServiceExceptionType member has the value zero.
		/// </summary>
		private BaseServiceExceptionType type;

		/// <summary>
		/// Initializes a new instance of the <see cref="Dortarix.QuareVex.General.BaseServiceException"/> class.
		/// </summary>
		public BaseServiceException()
			: base()
		{
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="Dortarix.QuareVex.General.BaseServiceException"/> class.
		/// </summary>
		/// <param name="message">The exception message.</param>
		public BaseServiceException(string message)
			: base(message)
		{
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="Dortarix.QuareVex.General.BaseServiceException"/> class.
		/// </summary>
		/// <param name="message">The exception message.</param>
		/// <param name="inner">The original exception.</param>
		public BaseServiceException(string message, Exception inner)
			: base(message, inner)
		{
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="Dortarix.QuareVex.General.BaseServiceException"/> class.
		/// </summary>
		/// <param name="info">The serialization information.</param>
		/// <param name="context">The streaming context.</param>
		public BaseServiceException(SerializationInfo info, StreamingContext context)
			: base(info, context) 
		{
			// Reads the integer written under "_type" by GetObjectData; the key must match.
			type = (BaseServiceExceptionType)info.GetInt32("_type");
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="Dortarix.QuareVex.General.BaseServiceException"/> class.
		/// </summary>
		/// <param name="type">The exception type.</param>
		public BaseServiceException(BaseServiceExceptionType type)
		{
			// No message is passed to the base, so only Type and ToString carry the kind.
			this.type = type;
		}

		/// <summary>
		/// Gets the exception type.
		/// </summary>
		public BaseServiceExceptionType Type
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
			// Unlike most sibling exceptions, this prints the stack trace after the kind, and that
			// part is empty if the exception was never thrown. The message is not shown.
			return "BaseServiceException:" + type.ToString() + Environment.NewLine + this.StackTrace;
		}
	}
}
