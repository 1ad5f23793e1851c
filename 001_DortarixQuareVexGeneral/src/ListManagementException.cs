using System;
using System.Text;
using System.Runtime.Serialization;

namespace Dortarix.QuareVex.General
{
	/// <summary>
	/// List Management Exception. 
	/// </summary>
	[Serializable()]
	public class ListManagementException : SIPCCBaseException
	{
		/// <summary>
		/// The exception type.
		/// </summary>
		public enum ExceptionType
		{
			/// <summary>
			/// The only member, with value zero, so Type holds it whichever constructor ran. It is
			/// stored as an integer under "_type".
			/// </summary>
			ContactManagementOperationInProgress
		}

		protected ListManagementException.ExceptionType type;

		/// <summary>
		/// Gets or sets the exception type.
		/// </summary>
		public ListManagementException.ExceptionType Type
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
		/// Initializes a new instance of the <see cref="Dortarix.QuareVex.General.ListManagementException"/> class.
		/// </summary>
		public ListManagementException()
			: base()
		{
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="Dortarix.QuareVex.General.ListManagementException"/> class.
		/// </summary>
		/// <param name="message">The exception message.</param>
		/// <param name="serviceID">The service identifier.</param>
		public ListManagementException(string message, int serviceID)
			: base(AddServiceIdToMessage(message, serviceID))
		{
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="Dortarix.QuareVex.General.ListManagementException"/> class.
		/// </summary>
		/// <param name="message">The exception message.</param>
		public ListManagementException(string message)
			: base(message)
		{
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="Dortarix.QuareVex.General.ListManagementException"/> class.
		/// </summary>
		/// <param name="message">The exception message.</param>
		/// <param name="inner">The original exception.</param>
		public ListManagementException(string message, Exception inner)
			: base(message, inner)
		{
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="Dortarix.QuareVex.General.ListManagementException"/> class.
		/// </summary>
		/// <param name="info">The serialization information.</param>
		/// <param name="context">The streaming context.</param>
		public ListManagementException(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
			// The key must match the one GetObjectData writes.
			type = (ListManagementException.ExceptionType)info.GetInt32("_type");
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="Dortarix.QuareVex.General.ListManagementException"/> class.
		/// </summary>
		/// <param name="type">The exception type.</param>
		public ListManagementException(ListManagementException.ExceptionType type)
		{
			this.type = type;
		}

		/// <summary>
		/// When overridden in a derived class, returns the serialization information with data about the exception.
		/// </summary>
		/// <param name="info">The serialization information.</param>
		/// <param name="context">The streaming context.</param>
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			// The base data is written first, so the message built from the service identifier
			// also survives.
			base.GetObjectData(info, context);
			info.AddValue("_type", type);
		}

		/// <summary>
		/// Creates and returns a string representation of the current exception.
		/// </summary>
		/// <returns>A string representation of the current exception.</returns>
		public override string ToString()
		{
			// Prints Message, not the kind. After the type-only constructor, no message has been
			// passed to the base.
			return "ListManagementException:" + this.Message;
		}

		/// <summary>
		/// No separator is inserted: message "Busy" with serviceID 12 gives "BusySR:12". A null
		/// message gives "SR:12", since StringBuilder.Append ignores null.
		/// </summary>
		private static string AddServiceIdToMessage(string message, int serviceID)
		{
			StringBuilder stringBuilder = new StringBuilder();
			stringBuilder.Append(message).Append("SR:").Append(serviceID);
			return stringBuilder.ToString();
		}
	}
}
