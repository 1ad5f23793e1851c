/*
 * Stands for one remote service through IServiceStateless. ID holds the service ID, State is
 * fetched on every read, and ServiceData builds one ServiceDataProxy and reuses it.
 */
using System;
using Dortarix.QuareVex.General.Serialization.Proxys;
using Dortarix.QuareVex.General.Stateless;

namespace Dortarix.QuareVex.General.Serialization.Proxys
{
    [Serializable]
    public class ServiceProxy : Proxy<IServiceStateless>, IService
    {
        #region Variables
        private IServiceData serviceData;
        #endregion

        #region Constructors
        /// <summary>
        /// Lets a subclass supply its own IServiceData; the public constructor passes null, so the
        /// first ServiceData read creates one.
        /// </summary>
        protected ServiceProxy(int serviceID, int componentID, IServiceData serviceData)
            : base(serviceID, componentID)
        {
            this.serviceData = serviceData;
        }
        public ServiceProxy(int serviceID, int componentID)
            : this(serviceID, componentID, null) { }
        #endregion

        #region Deserialization constructor
        /// <summary>
        /// Leaves serviceData null, so after deserialization the first ServiceData read builds a
        /// new proxy.
        /// </summary>
        protected ServiceProxy(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
            : base(info, context) { }
        #endregion

        #region Properties
        public virtual int ServiceID
        {
            get { return ID; }
        }

        public virtual ServiceState State
        {
            // Sends the literal name GetState, not the accessor name, with the service ID as the
            // only argument.
            get { return (ServiceState)SyncRequest("GetState", new object[] { ID }); }
        }

        public virtual IServiceData ServiceData
        {
            get
            {
                if (serviceData != null) { return serviceData; }
                return serviceData = new ServiceDataProxy(ServiceID, componentID);
            }
        }
        #endregion
    }
}
