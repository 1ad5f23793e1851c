/*
 * Statistics exception that carries an error code and keeps that code across serialization. Its
 * ToString shows the code followed by the message.
 */
using System;
using System.Runtime.Serialization;

namespace Dortarix.QuareVex.General.Statistics.Serialization {

  [Serializable()]
  public class StatisticsException : Exception, IStatisticsException {

    /// <summary>
    /// None marks the absence of a specific code.
    /// </summary>
    public StatisticsException() {
      ExceptionCode = StatisticsExceptionError.None;
    }

    public StatisticsException(StatisticsExceptionError errorCode, string message)
      : base(message) {
      ExceptionCode = errorCode;
    }

    /// <summary>
    /// Reads the code back from "_exceptionCode", the key that GetObjectData writes. Renaming one
    /// key without the other breaks the round trip.
    /// </summary>
    public StatisticsException(SerializationInfo info, StreamingContext context)
      : base (info, context) {
      ExceptionCode = StatisticsExceptionError.None;
      
      if (info != null) {
        ExceptionCode = (StatisticsExceptionError)info.GetValue("_exceptionCode", typeof(StatisticsExceptionError));
      }
    }

    public StatisticsExceptionError ExceptionCode { get; set; }
  
    /// <summary>
    /// Calls the base first so the standard exception fields are stored, then adds the code.
    /// </summary>
    public override void GetObjectData(SerializationInfo info, StreamingContext context) {
      base.GetObjectData(info, context);
      
      info.AddValue("_exceptionCode", ExceptionCode);
    }
  
    /// <summary>
    /// Produces the code, then "::", then the message.
    /// </summary>
    public override string ToString() {
      return string.Format("{0}::{1}", ExceptionCode, Message);
    }

  }
}
