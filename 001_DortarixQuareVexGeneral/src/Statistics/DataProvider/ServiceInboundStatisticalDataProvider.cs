using System;

namespace Dortarix.QuareVex.General.Statistics.DataProvider
{
    /// <summary>
    /// Service inbound statistics.
    /// </summary>
    [Serializable()]
    public class ServiceInboundStatisticalDataProvider: ServiceStatisticalDataProvider
    {
        /// <summary>
        /// Default constructor.
        /// </summary>
        public ServiceInboundStatisticalDataProvider(): base (SDPDataTableType.ServiceInboundSDPDT)
        {
        }
    }
}
