/*
 * Holds the signature for new messages, the one for replies or forwards, and a list of signatures,
 * all as settable properties.
 */
using System;
using System.Collections.Generic;

namespace Dortarix.QuareVex.General
{
    [Serializable]
    public class SignatureList : ISignatureList
    {
        public ISignature NewMessageSignature { get; set; }
        public ISignature ReplyForwardSignature { get; set; }
        public System.Collections.Generic.IList<ISignature> Signatures { get; set; }
    }
}
