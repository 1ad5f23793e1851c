using System;
using System.Runtime.Serialization;

namespace Dortarix.QuareVex.General
{
	/// <summary>
	/// The message control generic exception.
	/// </summary>
	[Serializable()]
	public class MessageControlGenericException : MessageControlException
	{
		/// <summary>
		/// Initializes a new instance of the <see cref="Dortarix.QuareVex.General.MessageControlGenericException"/> class.
		/// </summary>
		/// <param name="message">The Exception message.</param>
		public MessageControlGenericException(string message) : base(MessageControlExceptionType.Generic, message) { }

		/// <summary>
		/// Initializes a new instance of the <see cref="Dortarix.QuareVex.General.MessageControlGenericException"/> class.
		/// </summary>
		/// <param name="info">The serialization information</param>
		/// <param name="context">The streaming context.</param>
		public MessageControlGenericException(SerializationInfo info, StreamingContext context)
			: base(info, context) { }

		/// <summary>
		/// Displays the MessageControlGenericException with its message.
		/// </summary>
		/// <returns>Returns the exception in a string format.</returns>
		public override string ToString()
		{
			// Appends Message to the base text. The string constructor always sets the kind to
			// Generic, so the message is what tells instances apart.
			return base.ToString() + " Message:" + this.Message;
		}
	}
}
