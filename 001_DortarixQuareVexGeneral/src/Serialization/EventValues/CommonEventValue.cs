using System;

namespace Dortarix.QuareVex.General.Serialization.EventValues
{
    /// <summary>
    /// Generic class
    /// </summary>
    [Serializable]
    public class CommonEventValue : ICommonEventValue
    {
        private DateTime utcOperationDate;

        /// <summary>
        /// Constructor
        /// </summary>
        public CommonEventValue()
        {
            this.utcOperationDate = DateTime.UtcNow;
        }

        /// <summary>
        /// Sets and gets the date that the operation takes place
        /// </summary>
        public DateTime UTCOperationDate
        {
            [System.Diagnostics.DebuggerStepThrough()]
            get { return utcOperationDate; }
            [System.Diagnostics.DebuggerStepThrough()]
            set { utcOperationDate = value; }
        }

        /// <summary>
        /// Returns a string representation for the current
        /// </summary>
        /// <returns></returns>
        public override string ToString()
        {
            return utcOperationDate.ToString();
        }
    }
}
