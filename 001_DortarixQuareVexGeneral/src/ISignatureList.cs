/*
 * Holds a list of signatures, with the ones chosen for new messages and for replies or forwards.
 */
using System.Collections.Generic;

namespace Dortarix.QuareVex.General
{
    public interface ISignatureList
    {
        ISignature NewMessageSignature { get; }
        ISignature ReplyForwardSignature { get; }

        IList<ISignature> Signatures { get; }
    }
}
