/*
 * Exception types for the socket layer, plus the contract of a sender that makes remote calls.
 * Each request names a type and a method and passes its arguments as a params array. A request can
 * run asynchronously, with an optional callback and state; synchronously, returning an Object; or
 * as a broadcast.
 */
using System;
using Dortarix.Tools;
using System.Net;


namespace Dortarix.QuareVex.General.OneSocket
{
	/// <summary>
	/// Explicit codes 0 to 25. Generic is zero, so it is what an unassigned value reads as.
	/// </summary>
	public enum OneSocketExceptionType
	{
		Generic							= 0,
		UnspecifiedIPVersion			= 1,
		InvalidIPVersion				= 2,	
		InvalidUpdateDestinations		= 3,
		ProgramTermination				= 4,
		SocketNotConnected				= 5,
		SocketTerminate					= 6,
		NoBytesToRead					= 7,
		BytesReadMismatch				= 8,
		InvalidProtocol					= 9,
		InvalidMessage					= 10,
		EntityNotRunningInProcess		= 11,
		RemoteObjectNotFound			= 12,
		OneSocketSenderTerminate		= 13,
		OneSocketNotConfigured			= 14,
		InvalidComponentID				= 15,
		UndefinedEndpointOrComponentID	= 16,
        UndefinedEndpointOrConnection   = 17,
        ConnectionIDNotFound            = 18,
        UnableToConnectToDestination    = 19,
        CallBackTimeout                 = 20,
        SyncRequestResultNotFound       = 21,
        UnavailableService              = 22,
        RequestExpired                  = 23, 
        CannotUseReservedPort           = 24,
        ConnectOperationFailed          = 25,

	}

    public interface IOneSocketServerSender
    {
        void Ping();

        /// <summary>
        /// These overloads address a type and a method. Some add a timeout, a canSendToOther flag,
        /// an endpoint passed by ref, or a callback and state.
        /// </summary>
        void AsyncRequest(Int32 syncTimeout, String type, String methodName, params Object[] parameters);
		void AsyncRequest(String type, String methodName, params Object[] parameters);
        void AsyncRequest(Int32 syncTimeout, Boolean canSendToOther, String type, String methodName, params Object[] parameters);
		/// <summary>
		/// Because endpoint is passed by ref, the implementation can replace the caller's
		/// IPEndPoint variable.
		/// </summary>
		void AsyncRequest(ref IPEndPoint endpoint, String type, String methodName, params Object[] parameters);
		void AsyncRequest(Int32 asyncTimeout, AsyncCallback callback, Object state, String type, String methodName, params Object[] parameters);
		void AsyncRequest(bool canSendToOther, Int32 asyncTimeout, AsyncCallback callback, Object state, String type, String methodName, params Object[] parameters);
		void AsyncRequest(AsyncCallback callback, Object state, String type, String methodName, params Object[] parameters);
       

        /// <summary>
        /// These overloads add a remoteObjectID. When every argument is a string, a call such as
        /// AsyncRequest("t", "m", "x") binds here with "x" as the remoteObjectID, because a
        /// string-to-string match beats string-to-object. To reach the shorter overload, wrap such
        /// arguments in an object[].
        /// </summary>
        void AsyncRequest(Int32 asyncTimeout, String remoteObjectID, String type, String methodName, params Object[] parameters);
        void AsyncRequest(String remoteObjectID, String type, String methodName, params Object[] parameters);
		void AsyncRequest(String remoteObjectID, AsyncCallback callback, Object state, String type, String methodName, params Object[] parameters);
		void AsyncRequest(Int32 syncTimeout, String remoteObjectID, AsyncCallback callback, Object state, String type, String methodName, params Object[] parameters);
        void AsyncRequest(bool canSendToOther, Int32 syncTimeout, String remoteObjectID, AsyncCallback callback, Object state, String type, String methodName, params Object[] parameters);


		void AsyncBroadcastRequest(AsyncCallback callback, Object state, String type, String methodName, params Object[] parameters);

		/// <summary>
		/// SyncRequest(type, methodName, ...) and SyncRequest(remoteObjectID, type, methodName,
		/// ...) overlap in the same way when every argument is a string.
		/// </summary>
		Object SyncRequest(String type, String methodName, params Object[] parameters);
        Object SyncRequest(bool canSendToOther, String type, String methodName, params Object[] parameters);
        Object SyncRequest(String remoteObjectID, String type, String methodName, params Object[] parameters);
        Object SyncRequest(Int32 timeout, String remoteObjectID, String type, String methodName, params Object[] parameters);
        Object SyncRequest(Int32 timeout, bool canSendToOther, String type, String methodName, params Object[] parameters);
        

		void SetHealth(byte health);
	}
}
