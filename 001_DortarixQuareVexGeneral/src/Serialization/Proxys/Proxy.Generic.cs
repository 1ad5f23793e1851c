using System;
using System.Net;
using System.Runtime.Serialization;
using Dortarix.QuareVex.General.OneSocket;
using Dortarix.Tools;

namespace Dortarix.QuareVex.General.Serialization.Proxys
{
	/// <summary>
	/// Generic proxy used for object communications.
	/// </summary>
	/// <typeparam name="T">The type of object this proxy is willing to communicate.</typeparam>
	[Serializable]
	public class Proxy<T> : ISerializable
	{
		/// <summary>
		/// Gets the component ID.
		/// </summary>
		public int ComponentID => componentID;

		/// <summary>
		/// The ID of the remote object instance.
		/// </summary>
		protected int ID;

		/// <summary>
		/// The ID of the component this proxy will talk to by default.
		/// </summary>
		protected int componentID;

		/// <summary>
		/// The Remoting Server component End Point.
		/// </summary>
		protected IPEndPoint endPoint;

		/// <summary>
		/// Proxy constructor.
		/// </summary>
		/// <param name="ID">The ID of the remote object instance.</param>
		/// <param name="componentID">The ID of the component this proxy will talk to by default.</param>
		public Proxy(int ID, int componentID) : this(ID, componentID, null) { }

		/// <summary>
		/// Proxy constructor.
		/// </summary>
		/// <param name="ID">The ID of the remote object instance.</param>
		/// <param name="componentID">The ID of the component this proxy will talk to by default.</param>
		/// <param name="componentEndPoint">The End point.</param>
		public Proxy(int ID, int componentID, IPEndPoint componentEndPoint)
		{
			// Subclasses pass -1 as the instance ID, together with a fixed component ID per
			// service.
			this.ID = ID;
			// Every request is routed by this component ID through OneSocketSender.Connect.
			this.componentID = componentID;
			// Null when the caller gives no end point. Connect then receives null and works from
			// the component ID alone.
			endPoint = componentEndPoint;
		}

		/// <summary>
		/// Object constructor used to deserialize the object.
		/// </summary>
		/// <param name="info">The serialization information.</param>
		/// <param name="context">The streaming context.</param>
		protected Proxy(SerializationInfo info, StreamingContext context)
		{
			// These keys must match the ones written in GetObjectData. A missing "ID" or "CID"
			// throws a SerializationException.
			ID = info.GetInt32("ID");
			componentID = info.GetInt32("CID");
			// The end point may have been serialized as null, and then stays null here.
			endPoint = (IPEndPoint)info.GetValue("CEP", typeof(IPEndPoint));
		}

		/// <summary>
		/// Executes a <c>SyncRequest</c> call with attribute <c>discartable</c> set to <c>true</c>.
		/// </summary>
		/// <param name="methodName">The method name.</param>
		/// <param name="args">The method arguments.</param>
		/// <returns>A reference to the method's return value.</returns>
		protected object DiscartableSyncRequest(string methodName, params object[] args) { return SyncRequest<T>(true, methodName, args); }

		/// <summary>
		/// Executes a <c>SyncRequest</c> call.
		/// </summary>
		/// <param name="methodName">The method name.</param>
		/// <param name="args">The method arguments.</param>
		/// <returns>A reference to the method's return value.</returns>
		protected object SyncRequest(string methodName, params object[] args) { return SyncRequest<T>(methodName, args); }

		/// <summary>
		/// Executes a <c>SyncRequest</c> call.
		/// </summary>
		/// <param name="methodName">The method name.</param>
		/// <param name="args">The method arguments.</param>
		/// <typeparam name="C">The type of object to communicate.</typeparam>
		/// <returns>A reference to the method's return value.</returns>
		protected virtual object SyncRequest<C>(string methodName, params object[] args) { return SyncRequest<C>(true, methodName, args); }

		/// <summary>
		/// Executes a <c>SyncRequest</c> call.
		/// </summary>
		/// <param name="canSendToOther">if set to <c>true</c> this call can be sent to all network-domain registered instances if connection
		/// with this instance fails.</param>
		/// <param name="methodName">The method name.</param>
		/// <param name="args">The method arguments.</param>
		/// <typeparam name="C">The type of object to communicate.</typeparam>
		/// <returns>A reference to the method's return value.</returns>
		protected virtual object SyncRequest<C>(bool canSendToOther, string methodName, params object[] args)
		{
			// Captures the caller's database-instance context before the send, so it can be put
			// back afterwards.
			string dbInstance = HostingHelper.GetInstanceFromContext();
			try
			{
				// The remote type is sent as the assembly-qualified name of C, which may differ
				// from T, along with the method name and arguments. The return value is passed
				// back to the caller without a cast.
				return OneSocketSender.Connect(componentID, endPoint)
					.SyncRequest(canSendToOther, typeof(C).AssemblyQualifiedName, methodName, args);
			}
			finally
			{
				// Runs even when the send throws, so the caller's database-instance context is
				// restored whatever the socket call did to it.
				HostingHelper.SetInstanceContext(dbInstance);
			}
		}

		/// <summary>
		/// Executes a <c>SyncRequest</c> call.
		/// </summary>
		/// <param name="timeout">The communication timeout or <see cref="Timeout.Infinite"/> to wait indefinitely.</param>
		/// <param name="canSendToOther">if set to <c>true</c> this call can be sent to all network-domain registered instances if connection
		/// with this instance fails.</param>
		/// <param name="methodName">The method name.</param>
		/// <param name="args">The method arguments.</param>
		/// <typeparam name="C">The type of object to communicate.</typeparam>
		/// <returns>A reference to the method's return value.</returns>
		protected virtual object SyncRequest<C>(int timeout, bool canSendToOther, string methodName, params object[] args)
		{
			// Same context capture as the other request paths. The timeout is passed straight
			// through.
			string dbInstance = HostingHelper.GetInstanceFromContext();
			try
			{
				// The timeout may be Timeout.Infinite, which waits indefinitely.
				return OneSocketSender.Connect(componentID, endPoint)
					.SyncRequest(timeout, canSendToOther, typeof(C).AssemblyQualifiedName, methodName, args);
			}
			finally
			{
				// Restores the caller's database-instance context on both success and exception.
				HostingHelper.SetInstanceContext(dbInstance);
			}
		}

		/// <summary>
		/// Executes a <c>SyncRequest</c> call.
		/// </summary>
		/// <param name="timeout">The communication timeout or <see cref="Timeout.Infinite"/> to wait indefinitely.</param>
		/// <param name="methodName">The method name.</param>
		/// <param name="args">The method arguments.</param>
		/// <typeparam name="C">The type of object to communicate.</typeparam>
		/// <returns>A reference to the method's return value.</returns>
		protected virtual object SyncRequest<C>(int timeout, string methodName, params object[] args)
		{
			// This overload has no canSendToOther parameter.
			string dbInstance = HostingHelper.GetInstanceFromContext();
			try
			{
				// Passes null in the canSendToOther position instead of a bool.
				return OneSocketSender.Connect(componentID, endPoint)
					.SyncRequest(timeout, null, typeof(C).AssemblyQualifiedName, methodName, args);
			}
			finally
			{
				// Restores the database-instance context even if the request fails or times out.
				HostingHelper.SetInstanceContext(dbInstance);
			}
		}

		/// <summary>
		/// Executes an <c>AsyncRequest</c> call.
		/// </summary>
		/// <param name="methodName">The method name.</param>
		/// <param name="args">The method arguments.</param>
		protected void AsyncRequest(string methodName, params object[] args) { AsyncRequest<T>(methodName, args); }

		/// <summary>
		/// Executes an <c>AsyncRequest</c> call.
		/// </summary>
		/// <param name="methodName">The method name.</param>
		/// <param name="args">The method arguments.</param>
		/// <typeparam name="C">Type of object to communicate.</typeparam>
		protected virtual void AsyncRequest<C>(string methodName, params object[] args) { AsyncRequest<C>(true, methodName, args); }

		/// <summary>
		/// Executes an <c>AsyncRequest</c> call.
		/// </summary>
		/// <param name="canSendToOther">if set to <c>true</c> this call can be sent to all network-domain registered instances if connection
		/// with this instance fails.</param>
		/// <param name="methodName">The method name.</param>
		/// <param name="args">The method arguments.</param>
		/// <typeparam name="C">Type of object to communicate.</typeparam>
		protected virtual void AsyncRequest<C>(bool canSendToOther, string methodName, params object[] args)
		{
			// Captures the database-instance context around the fire-and-forget send as well.
			string dbInstance = HostingHelper.GetInstanceFromContext();
			try
			{
				// Only the type name, method name and arguments are sent; no result comes back to
				// the caller. The canSendToOther parameter is not forwarded to this call.
				OneSocketSender.Connect(componentID, endPoint).AsyncRequest(typeof(C).AssemblyQualifiedName, methodName, args);
			}
			finally
			{
				// Restores the context once the send returns or throws.
				HostingHelper.SetInstanceContext(dbInstance);
			}
		}

		/// <summary>
		/// Creates an async request message to be sent to the server.
		/// </summary>
		/// <param name="callback">The user callback that will be invoked when the remote method finishes.</param>
		/// <param name="state">The state to be propagated.</param>
		/// <param name="canSendToOther">if set to <c>true</c> this call can be sent to all network-domain registered instances if connection
		/// with this instance fails.</param>
		/// <param name="methodName">The fully qualified name of the method that will be called.</param>
		/// <param name="args">The arguments to be passed to the remote method.</param>
		/// <typeparam name="C">The type of the object to connect to.</typeparam>
		protected virtual void AsyncRequest<C>(AsyncCallback callback, object state, bool canSendToOther, string methodName, params object[] args)
		{
			// The database-instance context is captured here, but callback runs later and is not
			// wrapped by this try/finally.
			string dbInstance = HostingHelper.GetInstanceFromContext();
			try
			{
				// The callback and state are handed to the socket sender, which invokes the
				// callback when the remote method finishes.
				OneSocketSender.Connect(componentID, endPoint).AsyncRequest(callback, state, typeof(C).AssemblyQualifiedName, methodName, args);
			}
			finally
			{
				// Restores the context as soon as the request is sent, not when the callback
				// fires.
				HostingHelper.SetInstanceContext(dbInstance);
			}
		}

		/// <summary>
		/// Used when the <c>Proxy</c> is serialized. Do not call manually.
		/// </summary>
		/// <param name="info">The serialization information.</param>
		/// <param name="context">The streaming context.</param>
		public virtual void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			// Records the runtime subclass type, so deserialization builds the concrete proxy
			// rather than Proxy<T>.
			info.SetType(GetType());
			// The instance ID, component ID and end point are all that the deserialization
			// constructor needs to rebuild the connection target.
			info.AddValue("ID", ID);
			info.AddValue("CID", componentID);
			// Stored even when null. The reader casts it back to IPEndPoint.
			info.AddValue("CEP", endPoint);
		}
	}
}
