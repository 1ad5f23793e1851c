/*
 * An OneSocket exception fixed to the Generic type, carrying only a message.
 */
using System;
using System.Runtime.Serialization;

namespace Dortarix.QuareVex.General.OneSocket
{
    /// <summary>
    /// A generic OneSocket failure whose text says what went wrong.
    /// </summary>
    [Serializable]
    public class OneSocketGenericMessageException : OneSocketException
    {
        public OneSocketGenericMessageException(string message)
            : base(OneSocketExceptionType.Generic, message)
        {
        }

        /// <summary>
        /// Public here, this constructor restores the state that the base type serialized.
        /// </summary>
        public OneSocketGenericMessageException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }

        public override string ToString()
        {
            // Adds the message after the base text, separated by one space.
            return base.ToString() + " " + Message;
        }
    }
}
