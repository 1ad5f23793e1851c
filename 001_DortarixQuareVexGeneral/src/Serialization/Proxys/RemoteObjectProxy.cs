using System;
using System.Text;
using System.Runtime.Serialization;
using Dortarix.Tools;
using Dortarix.QuareVex.General.Remoting;
using Dortarix.QuareVex.General.OneSocket;

namespace Dortarix.QuareVex.General.Serialization.Proxys
{
    [Serializable]
    public class RemoteObjectProxy<T> : ISerializable
    {
        protected string connectionID;
        protected string remoteObjectID;

        /// <summary>
        /// Takes the connection from the static OneSocket.ConnectionIdentifier.
        /// </summary>
        public RemoteObjectProxy(string remoteObjectID)
            : this(OneSocket.OneSocket.ConnectionIdentifier, remoteObjectID)
        {
        }

        public RemoteObjectProxy(string connectionID, string remoteObjectID)
        {
            this.connectionID = connectionID;
            this.remoteObjectID = remoteObjectID;
        }

        /// <summary>
        /// Reads the keys ConnID and ROID, which must match the names GetObjectData writes.
        /// </summary>
        protected RemoteObjectProxy(SerializationInfo info, StreamingContext context)
        {
            connectionID = info.GetString("ConnID");
            remoteObjectID = info.GetString("ROID");
        }

        protected object SyncRequest(string methodName, params object[] args)
        {
            return SyncRequest<T>(methodName, args);
        }

        protected virtual object SyncRequest<C>(string methodName, params Object[] args)
        {
            // The context is restored in finally, so the thread leaves with the context it entered
            // with whether the send returns or throws.
            string instanceIdenf = HostingHelper.GetInstanceFromContext();
            try
            {
                return OneSocketSender.Connect(connectionID).SyncRequest(remoteObjectID, typeof(C).AssemblyQualifiedName, methodName, args);
            }
            finally
            {
                HostingHelper.SetInstanceContext(instanceIdenf);
            }
        }

        /// <summary>
        /// Same as the overload above, but passes a timeout through to the sender's SyncRequest.
        /// </summary>
        protected virtual object SyncRequest<C>(int timeout, string methodName, params Object[] args)
        {
            string instanceIdenf = HostingHelper.GetInstanceFromContext();
            try
            {
                return OneSocketSender.Connect(connectionID).SyncRequest(timeout, remoteObjectID, typeof(C).AssemblyQualifiedName, methodName, args);
            }
            finally
            {
                HostingHelper.SetInstanceContext(instanceIdenf);
            }
        }

        protected void AsyncRequest(string methodName, params Object[] args)
        {
            AsyncRequest<T>(methodName, args);
        }

        protected virtual void AsyncRequest<C>(string methodName, params Object[] args)
        {
            string instanceIdenf = HostingHelper.GetInstanceFromContext();
            try
            {
                OneSocketSender.Connect(connectionID).AsyncRequest(remoteObjectID, typeof(C).AssemblyQualifiedName, methodName, args);
            }
            finally
            {
                HostingHelper.SetInstanceContext(instanceIdenf);
            }
        }

        public virtual void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            // SetType records the runtime subclass, so deserialization rebuilds that subclass.
            // Each subclass therefore needs its own (SerializationInfo, StreamingContext)
            // constructor.
            info.SetType(GetType());

            info.AddValue("ConnID", connectionID);
            info.AddValue("ROID", remoteObjectID);
        }

        public override string ToString()
        {
            // Example: connection c1 and object o7 give c1|o7.
            return connectionID + "|" + remoteObjectID;
        }
    }
}
