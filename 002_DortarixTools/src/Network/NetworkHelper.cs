using Dortarix.Tools.ExtensionMethods;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Management;
using System.Net;
using System.Net.NetworkInformation;
using System.Net.Sockets;

namespace Dortarix.Tools.Network
{
    /// <summary>
    /// Static helpers that combine DNS, IP Helper, WMI and socket information about this machine.
    /// </summary>
    public class NetworkHelper
    {
        /// <summary>
        /// Returns an IP address of the machine
        /// </summary>
        /// <returns>current machine address</returns>
        public static IPAddress GetHostIP(AddressFamily family)
        {
            // Returns the first DNS address of the family, or null when none exists; the order
            // follows the resolver.
            IPHostEntry host = Dns.GetHostEntry(Dns.GetHostName());
            IPAddress[] addrs = host.AddressList;

            foreach (var addr in addrs)
            {
                if (addr.AddressFamily == family)
                {
                    return addr;
                }
            }
            return null;
        }

        /// <summary>
        /// Returns the best interface for accessing hostname
        /// </summary>
        /// <param name="hostname">hostname or ip</param>
        /// <returns>IPAddress object if successful; null otherwise</returns>
        public static IPAddress GetInterfaceIP(string hostname, AddressFamily family)
        {
            return IPHelper.GetByBest(hostname, family);
        }

        /// <summary>
        /// Converts an ip to a number
        /// </summary>
        /// <param name="ip">string address (0.0.0.0)</param>
        /// <returns>number representation</returns>
        public static long IPToNumber(string ip)
        {
            // Parse throws on invalid text and never returns null, so the 0 fallback cannot be
            // reached.
            IPAddress address = IPAddress.Parse(ip);
            if (address != null)
            {
                byte[] bytes = address.GetAddressBytes();
                return bytes.Length == 4 ? BitConverter.ToUInt32(bytes, 0) : BitConverter.ToInt64(bytes, 0);
            }
            return 0;
        }

        /// <summary>
        /// Converts an ip to a number
        /// </summary>
        /// <param name="ip">ip address</param>
        /// <returns>number representation</returns>
        public static long IPToNumber(IPAddress ip)
        {
            byte[] bytes = ip.GetAddressBytes();
            return bytes.Length == 4 ? BitConverter.ToUInt32(bytes, 0) : BitConverter.ToInt64(bytes, 0);
        }

        /// <summary>
        /// Converts a number into an ip
        /// </summary>
        /// <param name="address">numeric representation of an ip</param>
        /// <returns>string representation of an ip</returns>
        public static IPAddress NumberToIP(long address)
        {
            // Only an IPv4 value, 0 to 0xFFFFFFFF, is accepted in the same byte layout that
            // IPToNumber produces; larger values throw.
            IPAddress newAddress = new IPAddress(address);
            return newAddress;
        }

        /// <summary>
        /// Returns the integer representation of an ip address
        /// </summary>
        /// <param name="addr">the ip address</param>
        /// <returns>integer representation of the ip address</returns>
        public static string GetIPNumber(IPAddress addr)
        {
            string ipaddr = addr.ToString();
            try
            {
                string[] octets = ipaddr.Split('.');
                int ip1 = int.Parse(octets[0]);
                int ip2 = int.Parse(octets[1]);
                int ip3 = int.Parse(octets[2]);
                int ip4 = int.Parse(octets[3]);

                string number = string.Format("{0:D3}{1:D3}{2:D3}{3:D3}", ip1, ip2, ip3, ip4);
                return number;
            }
            catch
            {
                // Non-IPv4 text such as IPv6 fails parsing and falls back to the address with dots
                // removed.
                return ipaddr.Replace(".", "");
            }
        }

        /// <summary>
        /// Gets the local machine name
        /// </summary>
        /// <returns>machine name</returns>
        public static string GetMachineName()
        {
            return Dns.GetHostName();
        }

        /// <summary>
        /// Replaces the URL host with the local address that reaches it. If that lookup throws, it
        /// falls back to the first address of the machine.
        /// </summary>
        public static string GetLocalUri(string url, AddressFamily family)
        {
            UriBuilder ub = new UriBuilder(url);
            try
            {
                IPAddress ipAddr = NetworkHelper.GetInterfaceIP(ub.Host, family);

                // A null result from the lookup throws here, which sends control to the fallback
                // below.
                ub.Host = ipAddr.ToString().NormalizeIP();
            }
            catch
            {
                // in case of network problems, we try to use the first address of the machine found
                IPAddress ipAddr = NetworkHelper.GetHostIP(family);
                ub.Host = ipAddr.ToString().NormalizeIP();
            }

            return ub.ToString();
        }

        /// <summary>
        /// Checks if the hostOrIP name is the name or ip of the current machine
        /// </summary>
        /// <param name="hostOrIP">name or ip to be compared</param>
        /// <returns>true if the name or ip belongs to the current machine; otherwise, false</returns>
        public static bool IsLocal(string hostOrIP)
        {
            // An empty or null host is treated as this machine.
            if (string.IsNullOrEmpty(hostOrIP)) return true;

            // Both sides are normalized the same way before comparing, so that differing notations
            // of one address can match.
            string machine1 = hostOrIP.NormalizeIP(false).ToLower();
            string[] hostsAndIPs;
            IPAddress address;
            // A literal IP is compared only against addresses; a name is compared against names
            // and addresses.
            if (IPAddress.TryParse(machine1, out address))
            {
                hostsAndIPs = NetworkHelper.getLocalIPs();
            }
            else
            {
                hostsAndIPs = NetworkHelper.getLocalHostsAndIPs();
            }
            foreach (string hostOrIP1 in hostsAndIPs)
            {
                string machine2 = hostOrIP1.NormalizeIP(false).ToLower();
                if (machine2.Equals(machine1)) return true;
            }

            return false;
        }

        /// <summary>
        /// Returns a string array composed the local ip addresses
        /// </summary>
        /// <returns>array of strings</returns>
        public static string[] getLocalIPs()
        {
            // Loopback addresses are always included, even when DNS fails.
            HashSet<string> localMachines = new HashSet<string>(new List<string>() { "127.0.0.1", "::1".NormalizeIP() });

            // adiciona o ip atual
            try
            {
                // An empty host name asks DNS for this machine's own addresses.
                IPAddress[] IPs = Dns.GetHostAddresses(string.Empty);
                if (IPs != null)
                {
                    foreach (IPAddress addr in IPs)
                    {
                        localMachines.Add(addr.ToString().NormalizeIP());
                    }
                }
            }
            catch { }

            return localMachines.ToList().ToArray();
        }

        /// <summary>
        /// Returns a string array composed of the local hostnames and ip addresses
        /// </summary>
        /// <returns>array of strings</returns>
        public static string[] getLocalHostsAndIPs()
        {
            List<string> list = new List<string>();
            HashSet<string> localMachines = new HashSet<string>();
            string hostname = Dns.GetHostName();

            // Addresses go into the list before any name, and duplicate addresses are not removed.
            if (!localMachines.Contains(hostname)) localMachines.Add(hostname);

            localMachines.Add("127.0.0.1");
            localMachines.Add("localhost");
            localMachines.Add("::1".NormalizeIP());

            try
            {
                IPAddress[] IPs = Dns.GetHostAddresses(string.Empty);
                if (IPs != null)
                {
                    foreach (IPAddress addr in IPs)
                    {
                        list.Add(addr.ToString().NormalizeIP());
                        try
                        {
                            IPHostEntry host = Dns.GetHostEntry(addr);
                            localMachines.Add(host.HostName);
                        }
                        catch { }
                    }
                }
                // Names are only added once address resolution has succeeded; if it throws, only
                // the addresses collected so far are returned.
                list.AddRange(localMachines);
            }
            catch { }

            return list.ToArray();
        }

        /// <summary>
        /// Indicates if the given TCP port is being used
        /// </summary>
        /// <param name="port">port number</param>
        /// <returns>true if the port is already being used; otherwise, false</returns>
        public static bool IsTcpPortInUse(int port)
        {
            bool isOpen = false;

            IPGlobalProperties properties = IPGlobalProperties.GetIPGlobalProperties();
            // Only TCP listeners are checked, so ports used by established connections alone are
            // not reported.
            IPEndPoint[] endPoints = properties.GetActiveTcpListeners();
            foreach (IPEndPoint endPoint in endPoints)
            {
                if (endPoint.Port == port)
                {
                    isOpen = true;
                    break;
                }
            }

            return isOpen;
        }

        public static List<IPAddress> GetMachineIpAddresses()
        {
            List<IPAddress> ret = new List<IPAddress>();

            // Reads the addresses of IP-enabled adapters from WMI and includes both IPv4 and IPv6.
            using (ManagementObjectSearcher mos = new ManagementObjectSearcher("SELECT * FROM Win32_NetworkAdapterConfiguration WHERE IPEnabled = 'TRUE'"))
            {
                ManagementObjectCollection moc = mos.Get();

                foreach (ManagementObject mo in moc)
                {
                    // The IPAddress property of each adapter is a string array; every entry is
                    // parsed, and malformed text throws.
                    string[] addresses = (string[])mo["IPAddress"];

                    foreach (string ipAddress in addresses)
                    {
                        IPAddress address = IPAddress.Parse(ipAddress);
                        ret.Add(address);
                    }
                }
            }

            return ret;
        }
    }
}
