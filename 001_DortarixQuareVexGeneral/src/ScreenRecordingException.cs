/*
 * Defines a serializable screen-recording exception that carries a ScreenRecordingExceptionType.
 * The type None marks an exception built from a free-text message. ToString gives fixed
 * user-facing sentences for three types and a generic sentence for all other types. GetCode
 * returns a stable code string for typed exceptions and the display text for None.
 */
using System;
using System.Runtime.Serialization;

namespace Dortarix.QuareVex.General
{
    [Serializable()]
    public class ScreenRecordingException : Exception
    {
        private ScreenRecordingExceptionType type;

        protected ScreenRecordingException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            type = (ScreenRecordingExceptionType)info.GetValue("type", typeof(ScreenRecordingExceptionType));
        }

        /// <summary>
        /// None is the marker GetCode tests for.
        /// </summary>
        public ScreenRecordingException(string message) : base(message) { type = ScreenRecordingExceptionType.None; }
        public ScreenRecordingException(ScreenRecordingExceptionType type) { this.type = type; }

        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            info.AddValue("type", type);
            base.GetObjectData(info, context);
        }

        /// <summary>
        /// For None this returns ToString, which is the generic default sentence and not the
        /// supplied message. For other types it returns a code; for example, NoAvailableGateways
        /// gives "ScreenRecordingExceptionType:NoAvailableGateways".
        /// </summary>
        public string GetCode()
        {
            if (type == ScreenRecordingExceptionType.None)
                return this.ToString();

            return "ScreenRecordingExceptionType:" + type;
        }

        public override string ToString()
        {
            // None and any type not listed fall through to the generic sentence.
            switch (type)
            {
                case ScreenRecordingExceptionType.NotSuitableForScreenRecording:
                    return "The agent is not suitable for screen recording operations.";
                case ScreenRecordingExceptionType.NoAvailableGateways:
                    return "There are no available gateways.";
                case ScreenRecordingExceptionType.UnableToStartScreenRecording:
                    return "Unable to start or connect to the screen recording. Please retry again in a brief moment. Contact your supervisor.";
                default:
                    return "There is a problem with screen recording.";
            }
        }
    }
}
