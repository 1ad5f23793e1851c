/*
 * Identifiers for the system's services and application pools. Each is given an explicit number
 * from 1 to 19, so values stay fixed if members are reordered.
 */
using System;

namespace Dortarix.QuareVex.General
{
    public enum ComponentAppType
    {
        CallControlService  = 1,
        NotifierService     = 2,
        TimerService        = 3,
        QuareVexService   = 4,
        OneProxyService     = 5,
        OneParkService      = 6,
        OneMediaService     = 7,

        /// <summary>
        /// Marked obsolete; its value 8 remains, and later members keep their explicit numbers.
        /// </summary>
        [Obsolete]
        IMGatewayService    = 8,

        NATProxyService     = 9,
        BaseServiceAppPool  = 10,
        WebServicesAppPool  = 11,
        HardwareMonitoring  = 12,
        QuareVexScriptingService = 13,
        QuareVexAppPool   = 14,
        OneMediaCompressorService = 15,
        QuareVexImporterService = 16,
        QuareVexBaseService = 17,
        OneAgentAppPool = 18,
        MessageControl = 19
    }
}
