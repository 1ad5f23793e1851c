/*
 * Defines the exceptions thrown by the OneSocket layer. Every one carries a OneSocketExceptionType
 * code, and the subclasses add the detail that fits their case: a socket error, a request, a
 * remote endpoint, a connection ID or an entity type. Each class adds its own fields in
 * GetObjectData and has a matching serialization constructor that reads the same keys back, so an
 * instance can cross a serialization boundary with its detail intact. ToString builds on the base
 * text, which names only the type, and each subclass appends its own fields.
 */
using Dortarix.Tools;
using System;
using System.Net.Sockets;
using System.Runtime.Serialization;
using System.Text;

namespace Dortarix.QuareVex.General.OneSocket
{
    [Serializable]
    public class OneSocketException : SIPCCBaseException
    {
        /// <summary>
        /// The category code, read through Type. Constructors given no type set it to Generic.
        /// </summary>
        private OneSocketExceptionType type;

        public OneSocketExceptionType Type
        {
            get { return type; }
        }

        public OneSocketException(String message) : base(message)
        {
            type = OneSocketExceptionType.Generic;
        }

        public OneSocketException(String message, Exception inner) : base(message, inner)
        {
            type = OneSocketExceptionType.Generic;
        }

        /// <summary>
        /// Deserialization constructor. It must read "_type" under the same key that GetObjectData
        /// writes, or rebuilding the exception fails.
        /// </summary>
        public OneSocketException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            type = (OneSocketExceptionType)info.GetInt32("_type");
        }


        /// <summary>
        /// Builds a default message from the type name, for example "OneSocketException:" followed
        /// by the enum name.
        /// </summary>
        public OneSocketException(OneSocketExceptionType type)
            : this(type, "OneSocketException:" + type.ToString())
        {
        }

        public OneSocketException(OneSocketExceptionType type, String message)
            : base(message)
        {
            this.type = type;
        }

        public OneSocketException(OneSocketExceptionType type, String message, Exception inner)
            : base(message, inner)
        {
            this.type = type;
        }

        public OneSocketException(OneSocketExceptionType type, Exception inner)
            : this(type, "OneSocketException:" + type.ToString(), inner)
        {
        }

        /// <summary>
        /// Calls base first so message and inner exception are stored, then adds "_type". Each
        /// subclass chains onto this and adds its own keys after it.
        /// </summary>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
            info.AddValue("_type", type);
        }

        /// <summary>
        /// Gives only the prefix and the type name. Message, inner exception and stack trace are
        /// left out, and subclasses append their own fields to this text.
        /// </summary>
        public override string ToString()
        {
            return "OneSocketException:" + type.ToString();
        }

    }

    [Serializable]
    public class OneSocketTerminateException : OneSocketException
    {
        /// <summary>
        /// The socket error that ended the connection. It is kept separately from the generic type
        /// code, which is always SocketTerminate for this class.
        /// </summary>
        public SocketError Reason { get; private set; }

        public OneSocketTerminateException(SocketError reason)
            : base(OneSocketExceptionType.SocketTerminate)
            
        {
            Reason = reason;
        }

        public OneSocketTerminateException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            // Reason is written as an int by GetObjectData, so it is read back as an int and cast
            // to the enum.
            Reason = (SocketError)info.GetInt32("_reason");
        }

        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
            info.AddValue("_reason", (int)Reason);
        }

        public override string ToString()
        {
            // For a reset connection this gives "OneSocketException:SocketTerminate
            // Reason:ConnectionReset (10054)", with both the name and the numeric code.
            return base.ToString() + " Reason:" + Reason + " (" + ((int)Reason) + ")";
        }
    }

    /// <summary>
    /// Abstract base for errors tied to one request. The whole OneSocketRequestInfo object is
    /// serialized under "_requestInfo" as part of the object graph.
    /// </summary>
    [Serializable]
    public abstract class OneSocketRequestInfoException : OneSocketException
    {
        public OneSocketRequestInfo RequestInfo { get; private set; }

        public OneSocketRequestInfoException(OneSocketExceptionType type, OneSocketRequestInfo requestInfo) : base(type)
        {
            RequestInfo = requestInfo;
        }

        public OneSocketRequestInfoException(SerializationInfo info, StreamingContext context) : base(info, context)
        {
            RequestInfo = (OneSocketRequestInfo)info.GetValue("_requestInfo", typeof(OneSocketRequestInfo));
        }

        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
            info.AddValue("_requestInfo", RequestInfo);
        }
    }

    [Serializable]
    public class OneSocketEntityNotRunningInProcessException : OneSocketRequestInfoException
    {
        public string RemoteEndPoint { get; private set; }

        public OneSocketEntityNotRunningInProcessException(OneSocketRequestInfo requestInfo, string remoteEndPoint) : base(OneSocketExceptionType.EntityNotRunningInProcess, requestInfo)
        {
            RemoteEndPoint = remoteEndPoint;
        }

        public OneSocketEntityNotRunningInProcessException(SerializationInfo info, StreamingContext context) : base(info, context)
        {
            RemoteEndPoint = info.GetString("_remoteEndPoint");
        }

        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
            info.AddValue("_remoteEndPoint", RemoteEndPoint);
        }

        public override string ToString()
        {
            // Appends the target entity, the endpoint that was tried, and the full request text.
            return base.ToString() + " Entity:" + RequestInfo.EntityTo + " RemoteEndPoint:" + RemoteEndPoint + " RequestInfo:" + RequestInfo;
        }
    }

    [Serializable]
    public class OneSocketConnectionIDNotFoundException : OneSocketException
    {
        /// <summary>
        /// The ID that was looked up and not found. It may be null.
        /// </summary>
        public string ConnectionID { get; private set; }

        public OneSocketConnectionIDNotFoundException(string connectionID) : base(OneSocketExceptionType.ConnectionIDNotFound)
        {
            ConnectionID = connectionID;
        }

        public OneSocketConnectionIDNotFoundException(SerializationInfo info, StreamingContext context) : base(info, context)
        {
            ConnectionID = info.GetString("_connectionID");
        }

        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
            info.AddValue("_connectionID", ConnectionID);
        }

        public override string ToString()
        {
            // A null ID is printed as the word "null".
            return base.ToString() + " ConnectionID:" + (ConnectionID??"null");
        }
    }

    [Serializable]
    public class OneSocketEntityTypeException : OneSocketException
    {
        public EntityType Entity { get; private set; }

        public OneSocketEntityTypeException(OneSocketExceptionType type, EntityType entity) : base(type)
        {
            Entity = entity;
        }

        public OneSocketEntityTypeException(SerializationInfo info, StreamingContext context) : base(info, context)
        {
            // Read as an int and cast back to EntityType. GetObjectData must keep using the
            // "_entity" key.
            Entity = (EntityType)info.GetInt32("_entity");
        }

        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
            info.AddValue("_entity", Entity);
        }

        public override string ToString()
        {
            return base.ToString() + " Entity:" + Entity;
        }
    }
}
