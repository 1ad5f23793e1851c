/*
 * Defines a serializable message-control exception, derived from SIPCCBaseException, that carries
 * a MessageControlExceptionType. Constructors that take only a message tag the exception as
 * Generic. Constructors that take only a type build the message from the type name. The type
 * cannot be changed after construction and is kept across serialization under "_type", which is
 * read back as an Int32.
 */
using System;
using System.Runtime.Serialization;

namespace Dortarix.QuareVex.General
{
    [Serializable]
    public class MessageControlException : SIPCCBaseException
    {
        private MessageControlExceptionType type;

        public MessageControlExceptionType Type { get { return this.type; } }

        #region Contructors
        public MessageControlException(string message) : base(message)
        {
            type = MessageControlExceptionType.Generic;
        }
        
        public MessageControlException(string message, Exception inner) : base(message, inner) 
        {
            type = MessageControlExceptionType.Generic;
        }

        public MessageControlException(SerializationInfo info, StreamingContext context) : base(info, context) 
        {
            type = (MessageControlExceptionType)info.GetInt32("_type");
        }

        /// <summary>
        /// For example, type Generic produces the message "MessageControlException:Generic".
        /// </summary>
        public MessageControlException(MessageControlExceptionType type) : this(type, "MessageControlException:" + type.ToString()) { }
        public MessageControlException(MessageControlExceptionType type, string message)            
            : base(message)
        {
            this.type = type;   
        }
        
        public MessageControlException(MessageControlExceptionType type, string message, Exception inner)            
            : base(message, inner)
        {
            this.type = type;           
        }
        
        /// <summary>
        /// Builds the same type-derived message as the type-only constructor and keeps the inner
        /// exception.
        /// </summary>
        public MessageControlException(MessageControlExceptionType type, Exception inner) : this(type, "MessageControlException:" + type.ToString(), inner) { }                   
        #endregion

        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
            info.AddValue("_type", this.type);
        }

        /// <summary>
        /// Returns only the type name, so custom messages and inner exceptions do not appear in
        /// this text.
        /// </summary>
        public override string ToString()
        {
            return "MessageControlException:" + this.type.ToString();
        }
    }
}
