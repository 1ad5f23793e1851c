using System;
using System.Runtime.Serialization;

namespace Dortarix.QuareVex.General
{
	/// <summary>
	/// DataInteraction Exception.
	/// </summary>
	[Serializable()]
	public class DataInteractionException : Exception
	{
		/// <summary>
		/// The exception type.
		/// </summary>
		public enum ExceptionType
		{
			/// <summary>
			/// Stored by integer value under "_type", so reordering changes the kind a receiving
			/// process sees. DataInteractionAcceptTimeout, value zero, is what Type reports when a
			/// constructor sets no kind.
			/// </summary>
			DataInteractionAcceptTimeout,
			OperationFailed,
			DataInteractionReject
		}

		/// <summary>
		/// Publicly settable, so the value at serialization time is the one that travels.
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
		/// Serialized under "datainteraction". The object behind IMessage must be serializable, and
		/// a null value round-trips as null.
		/// </summary>
		protected IMessage datainteraction;

		/// <summary>
		/// Gets the datainteraction.
		/// </summary>
		public IMessage DataInteraction
		{
			get
			{
				return datainteraction;
			}
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="Dortarix.QuareVex.General.DataInteractionException"/> class.
		/// </summary>
		public DataInteractionException()
			: base()
		{
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="Dortarix.QuareVex.General.DataInteractionException"/> class.
		/// </summary>
		/// <param name="message">The exception message.</param>
		public DataInteractionException(string message)
			: base(message)
		{
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="Dortarix.QuareVex.General.DataInteractionException"/> class.
		/// </summary>
		/// <param name="message">The exception message.</param>
		/// <param name="inner">The original exception.</param>
		public DataInteractionException(string message, Exception inner)
			: base(message, inner)
		{
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="Dortarix.QuareVex.General.DataInteractionException"/> class.
		/// </summary>
		/// <param name="info">The serialization information.</param>
		/// <param name="context">The streaming context.</param>
		public DataInteractionException(SerializationInfo info, StreamingContext context)
			: base(info, context) 
		{
			// This class derives directly from Exception, so the base restores only the standard
			// exception fields. Both keys must match GetObjectData.
			type = (ExceptionType)info.GetInt32("_type");
			datainteraction = (IMessage)info.GetValue("datainteraction", typeof(IMessage));
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="Dortarix.QuareVex.General.DataInteractionException"/> class.
		/// </summary>
		/// <param name="type">The exception type.</param>
		/// <param name="message">The data interaction where the exception occured.</param>
		public DataInteractionException(ExceptionType type, IMessage message) 
		{
			// The parameter named message is the interaction, not text, so no message text reaches
			// the base.
			this.type = type;
			this.datainteraction = message;
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="Dortarix.QuareVex.General.DataInteractionException"/> class.
		/// </summary>
		/// <param name="type">The exception type.</param>
		/// <param name="datainteraction">The data interaction where the exception occured.</param>
		/// <param name="message">The exception message.</param>
		public DataInteractionException(ExceptionType type, IMessage datainteraction, string message)
			: base(message) 
		{
			this.type = type;
			this.datainteraction = datainteraction;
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
			info.AddValue("datainteraction", datainteraction);
		}

		/// <summary>
		/// Creates and returns a string representation of the current exception.
		/// </summary>
		/// <returns>A string representation of the current exception.</returns>
		public override string ToString() 
		{
			// Only the kind is printed; the interaction, message and stack trace are omitted.
			return "DataInteractionException:" + type.ToString();
		}
	}
}
