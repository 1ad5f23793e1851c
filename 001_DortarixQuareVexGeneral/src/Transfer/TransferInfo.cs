/*
 * Serializable transfer settings. Null flags leave a choice unset instead of forcing false.
 */
using System;

namespace Dortarix.QuareVex.General.Transfer
{
    [Serializable]
    public class TransferInfo
    {
        public string  SipData { get; set; }
        public string  TransferTo { get; set; }
        public bool? UseRefer { get; set; }
        public bool? StopRecordingOnTransferOut { get; set; }
    }
}
