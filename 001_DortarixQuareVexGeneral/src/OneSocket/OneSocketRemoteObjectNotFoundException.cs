/*
 * Signals that a request's remote object was not found, and shows the request's object ID, type,
 * method, argument count and endpoint in its text.
 */
using System;
using System.Runtime.Serialization;
using System.Linq;
using System.Collections.Generic;

namespace Dortarix.QuareVex.General.OneSocket
{
    [Serializable]
    public class OneSocketRemoteObjectNotFoundException : OneSocketRequestInfoException
    {
        public OneSocketRemoteObjectNotFoundException(OneSocketRequestInfo requestInfo) : base(OneSocketExceptionType.RemoteObjectNotFound, requestInfo) { }
        public OneSocketRemoteObjectNotFoundException(SerializationInfo info, StreamingContext context) : base(info, context) { }

        public override string ToString()
        {
            // Keeps only the Type text before its first comma, so "A.B, Asm" shows as "A.B", and a
            // null Type shows as "(null)". Null Arguments count as 0.
            return base.ToString() + " RemoteObjectID:" + RequestInfo.RemoteObjectID + " Type:" + (RequestInfo.Type ?? "(null),").Split(',')[0] + " MethodName:" + RequestInfo.MethodName + " ArgumentsCount: " + (RequestInfo.Arguments != null ? ((IEnumerable<object>)RequestInfo.Arguments).Count() : 0) + " EndPoint: " + RequestInfo.EndPoint;
        }
    }
}
