using System.Net;
using System.Net.Sockets;

namespace Dortarix.Tools.ExtensionMethods
{
    public static class IPExtension
    {
        /// <summary>
        /// The canonical text of an IP address, an IPv6 one in brackets as a URI host needs it.
        /// Text that is not an IP address (a host name) is returned unchanged.
        /// </summary>
        public static string NormalizeIP(this string ip)
        {
            return ip.NormalizeIP(true);
        }

        public static string NormalizeIP(this string ip, bool withBrackets)
        {
            IPAddress address;
            if (ip == null || !IPAddress.TryParse(ip.Trim('[', ']'), out address))
            {
                return ip;
            }
            string text = address.ToString();
            return withBrackets && address.AddressFamily == AddressFamily.InterNetworkV6 ? "[" + text + "]" : text;
        }

        public static IPVersion ToIPVersion(this AddressFamily family)
        {
            switch (family)
            {
                case AddressFamily.InterNetwork: return IPVersion.IPv4;
                case AddressFamily.InterNetworkV6: return IPVersion.IPv6;
                default: return IPVersion.None;
            }
        }
    }
}
