/*
 * Reports that a request was turned away because its gate predicted a waiting time at least as
 * long as the request's timeout. The gate name, timeout and predicted wait are kept as properties
 * and round-trip through serialization. The queue size and request rate appear only in the message
 * text.
 */
using System;
using System.Runtime.Serialization;
using System.Security.Permissions;

namespace Dortarix.QuareVex.General.Throttling
{
    [Serializable]
    public class ServerBusyException : Exception
    {
        public double RequestTimeout { get; private set; }
        public double ExpectedWaitingTime { get; private set; }
        public string GateName { get; private set; }

        /// <summary>
        /// The parameterless and message-only constructors leave both doubles at zero and GateName
        /// null.
        /// </summary>
        public ServerBusyException()
        {
        }

        public ServerBusyException(string message)
            : base(message)
        {
        }

        public ServerBusyException(string message, Exception exception)
            : base(message, exception)
        {
        }

        /// <summary>
        /// The numbers are concatenated with the current culture's formatting, so the same values
        /// can produce different message text on different machines.
        /// </summary>
        public ServerBusyException(string gateName, double requestTimeout, double expectedWaitingTime, int queueSize, double requestPerSecond)
            : base("Server too busy. Gate: " + gateName + ". Expected Waiting:" + expectedWaitingTime+". Request Timeout:"+requestTimeout + ". Queue Size:" + queueSize + ". Requests/sec:" + requestPerSecond)
        {
            this.RequestTimeout = requestTimeout;
            this.ExpectedWaitingTime = expectedWaitingTime;
            this.GateName = gateName;
        }

        protected ServerBusyException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            this.RequestTimeout = info.GetDouble("RequestTimeout");
            this.ExpectedWaitingTime = info.GetDouble("ExpectedWaitingTime");
            this.GateName = info.GetString("GateName");
        }

        [SecurityPermission(SecurityAction.Demand, SerializationFormatter = true)]
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
            info.AddValue("RequestTimeout", this.RequestTimeout);
            info.AddValue("ExpectedWaitingTime", this.ExpectedWaitingTime);
            info.AddValue("GateName", this.GateName);
        }
    }
}
