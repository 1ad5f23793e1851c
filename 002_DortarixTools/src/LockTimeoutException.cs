using System;
using System.Runtime.Serialization;

namespace Dortarix.Tools
{
    /// <summary>
    /// Thrown by TimedLock when the lock is not taken within its time-out.
    /// </summary>
    [Serializable]
    public class LockTimeoutException : Exception
    {
        public LockTimeoutException()
            : base("Timeout waiting for lock")
        {
        }

        protected LockTimeoutException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }
    }
}
