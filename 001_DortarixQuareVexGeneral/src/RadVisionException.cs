using System;
using System.Runtime.Serialization;
using System.Text;
using Dortarix.Tools;

namespace Dortarix.QuareVex.General
{
	/// <summary>
	/// Radvision exception.
	/// </summary>
	[Serializable()]
	public class RadVisionException : CallControlException
	{
		/// <summary>
		/// Looks up text for the stored rvError each time ToString runs.
		/// </summary>
		private string GetRadvisionErrorMessage()
		{
			return RadVisionUtils.GetRadvisionErrorMessage(rvError);
		}

		private string function;

		/// <summary>
		/// Gets or sets the radvision function.
		/// </summary>
		public string Function
		{
			get
			{
				return function;
			}
			set
			{
				function = value;
			}
		}

		private int rvError;

		/// <summary>
		/// Gets or sets the radvision error.
		/// </summary>
		public int RVError
		{
			get
			{
				return rvError;
			}
			set
			{
				rvError = value;
			}
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="Dortarix.QuareVex.General.RadVisionException"/> class.
		/// </summary>
		public RadVisionException()
			: base()
		{
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="Dortarix.QuareVex.General.RadVisionException"/> class.
		/// </summary>
		/// <param name="message">The Exception message.</param>
		public RadVisionException(string message)
			: base(message)
		{
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="Dortarix.QuareVex.General.RadVisionException"/> class.
		/// </summary>
		/// <param name="message">The Exception message.</param>
		/// <param name="inner">The original exception.</param>
		public RadVisionException(string message, Exception inner)
			: base(message, inner)
		{
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="Dortarix.QuareVex.General.RadVisionException"/> class.
		/// </summary>
		/// <param name="info">The serialization information.</param>
		/// <param name="context">The streaming context.</param>
		public RadVisionException(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
			// The keys "_function" and "_rvError" must match GetObjectData. Everything else is
			// restored by the base constructor before these lines run.
			function = info.GetString("_function");
			rvError = info.GetInt32("_rvError");
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="Dortarix.QuareVex.General.RadVisionException"/> class.
		/// </summary>
		/// <param name="function">The function where the exception occured.</param>
		/// <param name="rvError">The radvision error.</param>
		public RadVisionException(string function, int rvError) : this(function, rvError, -1) { }

		/// <summary>
		/// Initializes a new instance of the <see cref="Dortarix.QuareVex.General.RadVisionException"/> class.
		/// </summary>
		/// <param name="function">The function where the exception occured.</param>
		/// <param name="rvError">The radvision error.</param>
		/// <param name="severity">The error severity.</param>
		public RadVisionException(string function, int rvError, int severity)
			: base(CallControlException.ExceptionType.RadVision, severity)
		{
			// The kind is fixed to CallControlException.ExceptionType.RadVision. The two-argument
			// constructor passes -1 as severity.
			this.function = function;
			this.rvError = rvError;
		}

		/// <summary>
		/// When overridden in a derived class, returns the serialization information with data about the exception.
		/// </summary>
		/// <param name="info">The serialization information.</param>
		/// <param name="context">The streaming context.</param>
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			// The base data is written first, then the two fields read back by the serialization
			// constructor.
			base.GetObjectData(info, context);
			info.AddValue("_function", function);
			info.AddValue("_rvError", rvError);
		}

		/// <summary>
		/// Creates and returns a string representation of the current exception.
		/// </summary>
		/// <returns>A string representation of the current exception.</returns>
		public override string ToString()
		{
			// Example: function "Open" with error 5 gives "RadVisionException in function Open
			// with error 5: " plus the looked-up text. A null function prints as nothing. The
			// stack trace stays empty until the exception has been thrown.
			return "RadVisionException in function " + function + " with error " + rvError.ToString() + ": " + GetRadvisionErrorMessage() + Environment.NewLine + this.StackTrace;
		}

		/// <summary>
		/// Gets the exception code.
		/// </summary>
		public override string Code
		{
			// The same value for every instance; rvError and function play no part in it.
			get { return "RadVisionException:unknown"; }
		}
	}
}
