using System;

namespace Dortarix.QuareVex.General
{
    /// <summary>
    /// Values of ICallStateless.Transfer; the same as a TransferInfo.
    /// </summary>
    [Serializable]
    public class TransferParameters : Transfer.TransferInfo
    {
    }
}
