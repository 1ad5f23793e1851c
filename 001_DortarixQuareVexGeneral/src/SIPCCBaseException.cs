using System;
using System.Runtime.Serialization;

namespace Dortarix.QuareVex.General
{
    /// <summary>
    /// Base of the product's typed exceptions; serializable, so a server's exception reaches its
    /// caller with its type.
    /// </summary>
    [Serializable]
    public class SIPCCBaseException : Exception
    {
        public SIPCCBaseException()
        {
        }

        public SIPCCBaseException(string message) : base(message)
        {
        }

        public SIPCCBaseException(string message, Exception inner) : base(message, inner)
        {
        }

        protected SIPCCBaseException(SerializationInfo info, StreamingContext context) : base(info, context)
        {
        }

        /// <summary>
        /// The exception's code: its type name unless a subclass says otherwise.
        /// </summary>
        public virtual string Code
        {
            get { return GetType().Name; }
        }
    }
}
