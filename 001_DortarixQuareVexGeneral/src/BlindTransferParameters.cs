using System;

namespace Dortarix.QuareVex.General
{
    /// <summary>
    /// Values of ICall.BlindTransfer; the same as a BlindTransferInfo.
    /// </summary>
    [Serializable]
    public class BlindTransferParameters : Transfer.BlindTransferInfo
    {
    }
}
