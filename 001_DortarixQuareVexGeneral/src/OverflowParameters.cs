/*
 * Holds the settable values of an overflow request. The constructor sets only OverflowTo, and the
 * other members read null, zero or false until assigned. Unlike DialParameters, AnonymousCall here
 * is a plain bool, so it cannot be left unset.
 */
using System;

namespace Dortarix.QuareVex.General
{
    /// <summary>
    /// Values of ICall.Overflow: where the call overflows to and how.
    /// </summary>
    [Serializable]
    public class OverflowParameters
    {
        public OverflowParameters(string overflowTo)
        {
            OverflowTo = overflowTo;
        }

        public string OverflowTo { get; set; }
        public string SIPData { get; set; }
        public string OutgoingAddress { get; set; }
        public string ChargingNumber { get; set; }
        public bool AnonymousCall { get; set; }
        public int RemoteAnswerTimeout { get; set; }
        public bool UseRefer { get; set; }
        public bool NoEarlyMedia { get; set; }
    }
}
