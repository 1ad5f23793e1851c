/*
 * Defines a serializable social-channel exception that carries a SocialExceptionType. The base
 * message is never set, so ToString supplies the readable text: a fixed sentence for
 * InvalidNotificationType, a retry notice for RateLimitExceeded, and the enum name for all other
 * types. Serialization stores the type under the key "type".
 */
using System;
using System.Runtime.Serialization;

namespace Dortarix.QuareVex.General
{
    [Serializable()]
    public class SocialException : Exception
    {
        public SocialExceptionType Type { get; private set; }

        public SocialException(SocialExceptionType type)
        {
            Type = type;
        }

        /// <summary>
        /// A null message makes Message fall back to the framework default, while the inner
        /// exception can still carry the retry delay.
        /// </summary>
        public SocialException(SocialExceptionType type, Exception innerException) : base(null, innerException) 
        {
            Type = type;
        }

        protected SocialException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            // Must read the same "type" key that GetObjectData writes.
            Type = (SocialExceptionType)info.GetValue("type", typeof(SocialExceptionType));
        }

        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            info.AddValue("type", Type);
            base.GetObjectData(info, context);
        }

        public override string ToString()
        {
            switch (this.Type)
            {
                case SocialExceptionType.InvalidNotificationType:
                    return "Cannot use this method to this notification type";
                case SocialExceptionType.RateLimitExceeded:
                    // Expects the inner exception's message to hold the retry delay in seconds;
                    // with no inner exception it falls back to the enum name.
                    if (this.InnerException == null)
                        return this.Type.ToString();
                    // For example, an inner message of "30" gives "Rate Limit Exceeded - retry in:
                    // 30 seconds".
                    return "Rate Limit Exceeded - retry in: " + this.InnerException.Message + " seconds";
                default:
                    return this.Type.ToString();
            }
        }
    }
}
