/*
 * Plain serializable record of an application name, a numeric location ID, and IPv4 and IPv6
 * address strings.
 */
using System;

namespace Dortarix.QuareVex.General
{
    [Serializable]
    public class PhysicalLocation
    {
        /// <summary>
        /// Fields stay null or zero until callers assign them, as nothing is set here.
        /// </summary>
        public PhysicalLocation()
        {
        }

        public string ApplicationName;
        public int ComponentPhysicalLocationID;
        public string IPv4Address;
        public string IPv6Address;
    }
}
