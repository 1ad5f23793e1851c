/*
 * Holds credentials for a SIP proxy user together with a validation rule, a charging number, IPv4
 * and IPv6 ranges and an Encripted flag, as plain properties.
 */
using System;

namespace Dortarix.QuareVex.General
{
    [Serializable]
    public class SipProxySecurityUser
    {
        public string Username { get; set; }
        public string Password { get; set; }
        public string ValidationRule { get; set; }
        public string ChargingNumber { get; set; }
        public string IPRange { get; set; }
        public string IPv6Range { get; set; }
        public Boolean Encripted { get; set; }
    }
}
