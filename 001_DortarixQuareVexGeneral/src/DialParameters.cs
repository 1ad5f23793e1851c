/*
 * Carries the settable values of a dial request and has no logic. The nullable flags keep "unset"
 * apart from false. The plain int and bool members read 0 and false until assigned. An array of
 * forward reasons and a service travel with the request as given.
 */
using System;

namespace Dortarix.QuareVex.General
{
    /// <summary>
    /// Values of IDevice.Dial. A null flag means the caller left it unset.
    /// </summary>
    [Serializable]
    public class DialParameters
    {
        public string SIPData { get; set; }
        public string OutgoingAddress { get; set; }
        public string ChargingNumber { get; set; }
        public bool? AnonymousCall { get; set; }
        public string AudioPrefix { get; set; }
        public string VideoPrefix { get; set; }
        public InteractionMediaType RequestedMediaType { get; set; }
        public SessionType SessionType { get; set; }
        public int InternalAnswerTimeout { get; set; }
        public int RemoteAnswerTimeout { get; set; }
        /// <summary>
        /// Nothing here ties DetectVoiceMail to VoiceMailRegularExpression, so either may be set
        /// without the other.
        /// </summary>
        public bool DetectVoiceMail { get; set; }
        public string VoiceMailRegularExpression { get; set; }
        public IForwardReason[] ForwardReasons { get; set; }
        public bool? Record { get; set; }
        public bool? DisconnectOnRecordingFail { get; set; }
        public bool? ShowAutomaticRecording { get; set; }
        public IService Service { get; set; }
    }
}
