/*
 * Flags of IP versions; IPV4 and IPV6 are aliases, and All combines both.
 */
using System;

namespace Dortarix.Tools
{
    [Flags]
    public enum IPVersion
    {
        None = 0,
        IPv4 = 1,
        IPV4 = IPv4,
        IPv6 = 2,
        IPV6 = IPv6,
        All = IPv4 | IPv6
    }
}
