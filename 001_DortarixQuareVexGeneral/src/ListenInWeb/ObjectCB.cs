using System;

namespace Dortarix.QuareVex.General.ListenInWeb
{
    /// <summary>
    /// Common class for Object-type callback params
    /// </summary>
    [Serializable()]
    public class ObjectCB
    {
        /// <summary>
        /// Held as a string rather than an Exception object, so only the text travels with the
        /// serialized callback.
        /// </summary>
        private string exception;

        /// <summary>
        /// State can be any object; for serialization it must be serializable itself.
        /// </summary>
        private object state;

        /// <summary>
        /// Constructor
        /// </summary>
        public ObjectCB() { }

        /// <summary>
        /// Object 
        /// </summary>
        public object State
        {
            get { return state; }
            set { state = value; }
        }

        /// <summary>
        /// Exception to be conveyed
        /// </summary>
        public string Exception
        {
            get { return exception; }
            set { exception = value; }
        }
    }
}
