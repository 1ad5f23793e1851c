using System;
using System.Collections;

namespace Dortarix.QuareVex.General.Serialization
{
    /// <summary>
    /// Service Not Ready Reason List
    /// </summary>
    [Serializable]
    public class ServiceNotReadyReasonList : IServiceNotReadyReasonList
    {
        private ArrayList list;

        /// <summary>
        /// ctr
        /// </summary>
        public ServiceNotReadyReasonList()
        {
            list = new ArrayList();
        }

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="capacity"></param>
        public ServiceNotReadyReasonList(int capacity)
        {
            list = new ArrayList(capacity);
        }

        /// <summary>
        /// Gets a number of elements added
        /// </summary>
        public int Count
        {
            get { return list.Count; }
        }


        /// <summary>
        /// Adds a new ServiceNotReadyReason
        /// </summary>
        /// <param name="ServiceNotReadyReason"></param>
        public int Add(IServiceNotReadyReason ServiceNotReadyReason)
        {
            return list.Add(ServiceNotReadyReason);
        }

        /// <summary>
        /// Gets or sets an element
        /// </summary>
        public IServiceNotReadyReason this[int index]
        {
            get { return (IServiceNotReadyReason)list[index]; }
            set { list[index] = value; }
        }
    }
}
