/*
 * Defines a serializable listen-in exception whose only payload is a ListenInExceptionType. Every
 * constructor either leaves the base message empty or passes null, so callers read the Type or
 * ToString rather than Message. A call-control error type can be translated into a listen-in type
 * before construction. ToString maps each listed type to a fixed English sentence, and
 * serialization stores the type under the key "type".
 */
using System;
using System.Runtime.Serialization;

namespace Dortarix.QuareVex.General
{
    [Serializable()]
    public class ListenInException : Exception
    {
        public ListenInExceptionType Type { get; private set; }

        public ListenInException(ListenInExceptionType type)
        {
            Type = type;
        }
        
        /// <summary>
        /// Passing a null message makes Exception.Message fall back to the framework's generic
        /// default text, while the inner exception is kept.
        /// </summary>
        public ListenInException(ListenInExceptionType type, Exception innerException)
            : base(null, innerException)
        {
            Type = type;
        }

        /// <summary>
        /// The call-control type is converted first, so the instance stores only the translated
        /// listen-in type.
        /// </summary>
        public ListenInException(CallControlException.ExceptionType exceptionType)
            : this(ConvertCCException(exceptionType))
        { }

        protected ListenInException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            // This key must match the one written in GetObjectData, or deserialization throws.
            Type = (ListenInExceptionType)info.GetValue("type", typeof(ListenInExceptionType));
        }

        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            info.AddValue("type", Type);
            base.GetObjectData(info, context);
        }

        private static ListenInExceptionType ConvertCCException(CallControlException.ExceptionType exceptionType)
        {
            // Only CallControlOperationNotAllowed keeps its meaning. Every other call-control
            // type, for example SwitchingBusy, collapses to CallControlOther.
            if (exceptionType == CallControlException.ExceptionType.CallControlOperationNotAllowed)
                return ListenInExceptionType.OperationNotAllowed;
            else
                return ListenInExceptionType.CallControlOther;
        }

        public override string ToString()
        {
            switch (Type)
            {
                case ListenInExceptionType.NoCurrentCall:
                    return "There are no current call for this request.";
                case ListenInExceptionType.RequestTimeoutExpired:
                    return "Request's timeout expired.";
                case ListenInExceptionType.NumberOfTriesExceeded:
                    return "Number of tries for this request exceeded.";
                case ListenInExceptionType.AgentDoesNotSupportScreenRecording:
                    return "Agent does not support ScreenRecording at the time.";
                case ListenInExceptionType.ScreenListenInEnded:
                    return "Screen ListenIn ended.";
                case ListenInExceptionType.RequestTimeoutToExpire:
                    return "Request's timeout expired. Will be deleted on ListenIn execution end.";
                case ListenInExceptionType.ErrorFetchingHostData:
                    return "Error while fetching the host data.";
                case ListenInExceptionType.NoAvailableScreenRecordingGateways:
                    return "No available screen recording gateways at the time.";
                case ListenInExceptionType.ErrorFechingScreenRecordingGateways:
                    return "Error while fetching the gateways.";
                case ListenInExceptionType.OperationNotAllowed:
                    return "Listen in operation not allowed.";
                default:
                    // CallControlOther and any type not listed above return an empty string.
                    return "";
            }
        }
    }
}
