/*
 * Transfer data that adds an outgoing address to the shared transfer fields.
 */
using System;

namespace Dortarix.QuareVex.General.Transfer
{
    [Serializable]
    public class BlindTransferInfo : TransferInfo
    {
        public string OutgoingAddress { get; set; }
    }
}
