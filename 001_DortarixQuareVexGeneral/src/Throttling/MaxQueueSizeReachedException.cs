/*
 * Reports that a gate's request queue went over its maximum size, carrying the gate name and that
 * limit. Both values are written to and read back from serialization data under the keys GateName
 * and MaxQueueSize. The message-only constructors leave GateName null and MaxQueueSize zero.
 */
using System;
using System.Runtime.Serialization;
using System.Security.Permissions;

namespace Dortarix.QuareVex.General.Throttling
{
    [Serializable]
    public class MaxQueueSizeReachedException : Exception
    {
        public int MaxQueueSize { get; private set; }
        public string GateName { get; private set; }

        public MaxQueueSizeReachedException()
        {
        }

        public MaxQueueSizeReachedException(string message)
            : base(message)
        {
        }

        public MaxQueueSizeReachedException(string message, Exception exception)
            : base(message, exception)
        {
        }

        /// <summary>
        /// Example: gate name G and size 1000 give the message "Max queue size reached: 1000. Gate:
        /// G".
        /// </summary>
        public MaxQueueSizeReachedException(string gateName, int maxQueueSize)
            : base("Max queue size reached: " + maxQueueSize + ". Gate: "+gateName)
        {
            this.GateName = gateName;
            this.MaxQueueSize = maxQueueSize;
        }

        protected MaxQueueSizeReachedException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            this.GateName = info.GetString("GateName");
            this.MaxQueueSize = info.GetInt32("MaxQueueSize");
        }

        [SecurityPermission(SecurityAction.Demand, SerializationFormatter = true)]
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
            info.AddValue("GateName", this.GateName);
            info.AddValue("MaxQueueSize", this.MaxQueueSize);
        }
    }
}
