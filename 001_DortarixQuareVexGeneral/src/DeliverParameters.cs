using System;

namespace Dortarix.QuareVex.General
{
    /// <summary>
    /// Optional values of ICall.Deliver. A null flag means the caller left it unset.
    /// </summary>
    [Serializable]
    public class DeliverParameters
    {
        public string SIPData { get; set; }
        public string DisplayName { get; set; }
        public int LocalAnswerTimeout { get; set; }
        public bool Record { get; set; }
        public bool? DisconnectOnRecordingFail { get; set; }
        public bool ShowAutomaticRecording { get; set; }
        public bool NoEarlyMedia { get; set; }
        public string OutgoingAddress { get; set; }
        public string ChargingNumber { get; set; }
        public bool? Anonymous { get; set; }
    }
}
