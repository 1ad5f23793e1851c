using System;
using System.Runtime.Serialization;

namespace Dortarix.QuareVex.General
{
	/// <summary>
	///  Script Engine Exception.
	/// </summary>
	[Serializable()]
	public class ScriptEngineException : SIPCCBaseException
	{
		/// <summary>
		/// The exception type.
		/// </summary>
		public enum ExceptionType
		{
			/// <summary>
			/// Stored by integer value under "_type", so reordering changes the kind a receiving
			/// process sees. UnableToExecute, value zero, is what Type reports when a constructor
			/// sets no kind.
			/// </summary>
			UnableToExecute,
			ExtensionNotSupported
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="Dortarix.QuareVex.General.ScriptEngineException"/> class.
		/// </summary>
		public ScriptEngineException()
			: base()
		{
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="Dortarix.QuareVex.General.ScriptEngineException"/> class.
		/// </summary>
		/// <param name="message">The exception message.</param>
		public ScriptEngineException(string message)
			: base(message)
		{
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="Dortarix.QuareVex.General.ScriptEngineException"/> class.
		/// </summary>
		/// <param name="message">The exception message.</param>
		/// <param name="inner">The original exception.</param>
		public ScriptEngineException(string message, Exception inner)
			: base(message, inner)
		{
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="Dortarix.QuareVex.General.ScriptEngineException"/> class.
		/// </summary>
		/// <param name="info">The serialization information.</param>
		/// <param name="context">The streaming context.</param>
		public ScriptEngineException(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
			// The key must match the one GetObjectData writes.
			type = (ScriptEngineException.ExceptionType)info.GetInt32("_type");
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="Dortarix.QuareVex.General.ScriptEngineException"/> class.
		/// </summary>
		/// <param name="type">The type of the exception.</param>
		public ScriptEngineException(ScriptEngineException.ExceptionType type)
		{
			// No message reaches the base, so the kind is visible only through Type and ToString.
			this.type = type;
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="Dortarix.QuareVex.General.ScriptEngineException"/> class.
		/// </summary>
		/// <param name="type">The type of the exception.</param>
		/// <param name="message">The exception message.</param>
		public ScriptEngineException(ScriptEngineException.ExceptionType type, string message)
			: base(message)
		{
			// The message is kept for Message, but ToString does not print it.
			this.type = type;
		}

		/// <summary>
		/// Gets the exception type.
		/// </summary>
		public ScriptEngineException.ExceptionType Type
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
			// Written after the base data. The enum is stored and read back as its integer value.
			info.AddValue("_type", type);
		}

		/// <summary>
		/// Creates and returns a string representation of the current exception.
		/// </summary>
		/// <returns>A string representation of the current exception.</returns>
		public override string ToString()
		{
			// Produces, for example, "ScriptEngineException:ExtensionNotSupported". The message,
			// inner exception and stack trace are omitted.
			return "ScriptEngineException:" + type.ToString();
		}

		private ScriptEngineException.ExceptionType type;
	}
}
