/*
 * Remote object proxy that also records a component ID, the local listener endpoint at creation
 * time and an optional inner proxy of the same kind, forming a chain that is serialized with it.
 * Its request overrides open a connection through OneSocketSender using the connection ID,
 * component ID and stored endpoint. They pass the remote object ID, the assembly-qualified name of
 * the type argument, the method name and the arguments. Each request saves the hosting instance
 * context first and restores it afterwards, even when the call throws.
 */
using System;
using System.Net;
using System.Runtime.Serialization;
using Dortarix.QuareVex.General.OneSocket;
using Dortarix.Tools;

namespace Dortarix.QuareVex.General.Serialization.Proxys
{
	[Serializable]
	public class RemoteObjectStackedProxy<T> : RemoteObjectProxy<T>
	{
		#region Ctors

        /// <summary>
        /// Uses the current connection identifier, component -1 and no inner proxy.
        /// </summary>
        public RemoteObjectStackedProxy(string remoteObjectID) : 
            this(OneSocket.OneSocket.ConnectionIdentifier, remoteObjectID, -1, null) {}

        /// <summary>
        /// Wraps proxy for componentID, with no remote object ID of its own.
        /// </summary>
        public RemoteObjectStackedProxy(int componentID, RemoteObjectStackedProxy<T> proxy) : 
            this(OneSocket.OneSocket.ConnectionIdentifier, null, componentID, proxy){}

		public RemoteObjectStackedProxy(string connectionID, string remoteObjectID, int componentID, RemoteObjectStackedProxy<T> proxy) : 
            base(connectionID, remoteObjectID)
		{
			this.componentID = componentID;
            // Captures the listener endpoint at construction, which IsLoopBack later compares
            // against.
            endPoint = OneSocketListener.EndPoint;
			this.proxy = proxy;
		}
		#endregion

		public RemoteObjectStackedProxy(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
			// The inner proxy is deserialized recursively, so the whole chain is rebuilt; a stored
			// null comes back as null.
			proxy = (RemoteObjectStackedProxy<T>)info.GetValue("proxy", typeof(RemoteObjectStackedProxy<T>));
			componentID = info.GetInt32("CID");
            endPoint = (IPEndPoint) info.GetValue("EP", typeof (IPEndPoint));
		}

		#region Public Methods

        /// <summary>
        /// True only when an endpoint is stored and it equals the current listener endpoint. A
        /// proxy rebuilt where the listener has a different endpoint reports false.
        /// </summary>
        public bool IsLoopBack
        {
            get { return endPoint != null && endPoint.Equals(OneSocketListener.EndPoint); }
        }

        #endregion
        #region ISerializable Members

		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData(info, context);
			// Called after the base so the stream records the concrete runtime type, which lets a
			// subclass such as FacebookProxy be rebuilt through its own serialization constructor.
			info.SetType(GetType());
			info.AddValue("proxy", proxy);
			info.AddValue("CID", componentID);
            info.AddValue("EP", endPoint);
		}
		#endregion

		#region Protected methods

		protected override object SyncRequest<C>(string methodName, params object[] args)
		{
			// The instance context read here is put back in the finally block, whether the call
			// returns or throws.
			var contextInstanceID = HostingHelper.GetInstanceFromContext();
            try
            {
                return OneSocketSender.Connect(connectionID, componentID, endPoint).SyncRequest(remoteObjectID, typeof(C).AssemblyQualifiedName, methodName, args);
            }
            finally
            {
                HostingHelper.SetInstanceContext(contextInstanceID);
            }
		}

		/// <summary>
		/// Same as above, but passes timeout on to the connection's SyncRequest.
		/// </summary>
		protected override object SyncRequest<C>(int timeout, string methodName, params object[] args)
		{
			var contextInstanceID = HostingHelper.GetInstanceFromContext();
            try
            {
                return OneSocketSender.Connect(connectionID, componentID, endPoint).SyncRequest(timeout, remoteObjectID, typeof(C).AssemblyQualifiedName, methodName, args);
            }
            finally
            {
                HostingHelper.SetInstanceContext(contextInstanceID);
            }
		}

		/// <summary>
		/// Does not wait for a result; the context is restored the same way.
		/// </summary>
		protected override void AsyncRequest<C>(string methodName, params object[] args)
		{
			var contextInstanceID = HostingHelper.GetInstanceFromContext();
			try
			{
				OneSocketSender.Connect(connectionID, componentID, endPoint).AsyncRequest(remoteObjectID, typeof(C).AssemblyQualifiedName, methodName, args);
			}
			finally
			{
				HostingHelper.SetInstanceContext(contextInstanceID);
			}
		}

		#endregion Protected Methods

		#region Protected Fields

		/// <summary>
		/// Inner proxy of the chain, or null.
		/// </summary>
		protected RemoteObjectStackedProxy<T> proxy;
		protected int componentID;
        protected IPEndPoint endPoint;

		#endregion
	}
}
