using System;
using System.Diagnostics.CodeAnalysis;

namespace Dortarix.QuareVex.General.Serialization.EventValues
{
    /// <summary>
    /// Service Event Value
    /// </summary>
    [Serializable]
    public class ServiceEventValue : CommonEventValue, IServiceEventValue
    {
        private readonly IService service;

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="service"></param>
        public ServiceEventValue(IService service)
        {
            this.service = service;
        }

        /// <summary>
        /// Gets a Service Object
        /// </summary>
        public IService Service
        {
            get { return service; }
        }
    }
}
