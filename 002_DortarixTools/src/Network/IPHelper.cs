/*
 * Finds the local IP address the machine would use to reach a host, calling Windows IP Helper
 * functions through P/Invoke and falling back to DNS lookups of the local host name. The public
 * GetByBest resolves the host and asks GetBestInterface for the outgoing interface index.
 * GetByInterface then walks the address table for that interface's primary address. When that
 * address is loopback, GetOtherByRouting scans the routing table for a route covering the target
 * and retries with its interface. The sequential structs mirror native table rows, and each lookup
 * allocates and frees its own native buffer.
 */
using System;
using System.Net;
using System.Net.Sockets;
using System.Runtime.InteropServices;

namespace Dortarix.Tools.Network
{
    /// <summary>
    /// Class for helping determine local IPs.
    /// </summary>
    public class IPHelper
    {
        /// <summary>
        /// Mirrors a node of a native linked list of address and mask strings. Equals compares
        /// Context, the raw Next pointer, the address and the mask, so two nodes with equal text
        /// but different Next pointers are unequal.
        /// </summary>
        [StructLayout(LayoutKind.Sequential)]
        public struct IP_ADDR_STRING
        {
            public nint Next;
            
            public IP_ADDRESS_STRING IpAddress;
            
            public IP_ADDRESS_STRING Mask;
    
            public Int32 Context;

            public override int GetHashCode()
            {
                return base.GetHashCode();
            }

            public override bool Equals(object obj)
            {
                if (obj == null)
                {
                    return false;
                }
                try
                {
                    // Unboxing an object of another type throws InvalidCastException, which the
                    // catch below turns into false.
                    IP_ADDR_STRING convObj = (IP_ADDR_STRING)obj;
                    if (this.Context != convObj.Context)
                    {
                        return false;
                    }
                    if (!this.Next.Equals(convObj.Next))
                    {
                        return false;
                    }
                    if (!this.IpAddress.Equals(convObj.IpAddress))
                    {
                        return false;
                    }
                    if (!this.Mask.Equals(convObj.Mask))
                    {
                        return false;
                    }

                    return true;
                }
                catch
                {
                    return false;
                }
            }

            /// <summary>
            /// Both operators box their arguments and route through Equals, so they inherit its
            /// null and type handling.
            /// </summary>
            public static bool operator == (IP_ADDR_STRING x, IP_ADDR_STRING y)
            {
                return x.Equals(y);
            }

            public static bool operator != (IP_ADDR_STRING x, IP_ADDR_STRING y)
            {
                return !x.Equals(y);
            }
        }

        /// <summary>
        /// The address text is marshalled as an inline 16-byte character buffer, not as a string
        /// pointer.
        /// </summary>
        [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Ansi)]
        public struct IP_ADDRESS_STRING
        {
            [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 16)]
            public string Address;

            public override int GetHashCode()
            {
                return base.GetHashCode();
            }

            public override bool Equals(object obj)
            {
                if (obj == null)
                {
                    return false;
                }
                try
                {
                    IP_ADDRESS_STRING convObj = (IP_ADDRESS_STRING)obj;
                    // Two null addresses count as equal and exactly one null counts as unequal.
                    // Otherwise an ordinal string comparison decides.
                    if (this.Address == null && convObj.Address == null)
                    {
                        return true;
                    }
                    else if (this.Address == null || convObj.Address == null)
                    {
                        return false;
                    }
                    return this.Address.Equals(convObj.Address);
                }
                catch
                {
                    return false;
                }
            }

            public static bool operator == (IP_ADDRESS_STRING x, IP_ADDRESS_STRING y)
            {
                return x.Equals(y);
            }

            public static bool operator != (IP_ADDRESS_STRING x, IP_ADDRESS_STRING y)
            {
                return !x.Equals(y);
            }
        }

        /// <summary>
        /// Bit flag in MIB_IPADDRROW.wType marking an interface's primary address; GetByInterface
        /// tests it with a bitwise AND.
        /// </summary>
        const ushort MIB_IPADDR_PRIMARY = 0x0001;
        /// <summary>
        /// Win32 code that the sizing call is expected to return when given no buffer, having
        /// written the required size into pdwSize.
        /// </summary>
        const int ERROR_INSUFFICIENT_BUFFER = 122;
        const int NO_ERROR = 0;

        /// <summary>
        /// P/Invoke declarations for IP Helper. The two table functions are used in two calls: the
        /// first, with a null pointer, reports the buffer size needed, and the second fills the
        /// buffer.
        /// </summary>
        public class IPHlpAPI32Wrapper
        {
            [DllImport("iphlpapi.dll", SetLastError = true)]
            public static extern int GetBestInterface(UInt32 DestAddr, out UInt32 BestIfIndex);

            [DllImport("IpHlpApi.dll")]
            [return: MarshalAs(UnmanagedType.U4)]
            public static extern int GetIpForwardTable(nint pIpForwardTable, [MarshalAs(UnmanagedType.U4)] ref int pdwSize, bool bOrder);

            [DllImport("iphlpapi.dll")]
            public static extern int GetIpAddrTable(nint pIpAddrTable, ref int pdwSize, bool bOrder);
        }

        /// <summary>
        /// One row of the native IPv4 address table: address, interface index, mask, broadcast
        /// address, reassembly size, a padding word and a type flag word. Equals compares every
        /// field.
        /// </summary>
        [StructLayout(LayoutKind.Sequential)]
        public struct MIB_IPADDRROW
        {
            public uint dwAddr;
            public uint dwIndex;
            public uint dwMask;
            public uint dwBCastAddr;
            public uint dwReasmSize;
            public ushort unused1;
            public ushort wType;

            public override int GetHashCode()
            {
                return base.GetHashCode();
            }

            public override bool Equals(object obj)
            {
                if (obj == null)
                {
                    return false;
                }
                try
                {
                    MIB_IPADDRROW convObj = (MIB_IPADDRROW)obj;
                    if (this.dwAddr != convObj.dwAddr)
                    {
                        return false;
                    }
                    if (this.dwBCastAddr != convObj.dwBCastAddr)
                    {
                        return false;
                    }
                    if (this.dwIndex != convObj.dwIndex)
                    {
                        return false;
                    }
                    if (this.dwMask != convObj.dwMask)
                    {
                        return false;
                    }
                    if (this.dwReasmSize != convObj.dwReasmSize)
                    {
                        return false;
                    }
                    if (this.unused1 != convObj.unused1)
                    {
                        return false;
                    }
                    if (this.wType != convObj.wType)
                    {
                        return false;
                    }

                    return true;
                }
                catch
                {
                    return false;
                }
            }

            public static bool operator == (MIB_IPADDRROW x, MIB_IPADDRROW y)
            {
                return x.Equals(y);
            }

            public static bool operator != (MIB_IPADDRROW x, MIB_IPADDRROW y)
            {
                return !x.Equals(y);
            }
        }

        /// <summary>
        /// One row of the native IPv4 routing table. Each field is marshalled as an unsigned 32-bit
        /// value but stored in an int, so values with the top bit set, such as many masks, appear
        /// negative in C#.
        /// </summary>
        [StructLayout(LayoutKind.Sequential)]
        public struct MIB_IPFORWARDROW
        {
            [MarshalAs(UnmanagedType.U4)]
            public int dwForwardDest;
            [MarshalAs(UnmanagedType.U4)]
            public int dwForwardMask;
            [MarshalAs(UnmanagedType.U4)]
            public int dwForwardPolicy;
            [MarshalAs(UnmanagedType.U4)]
            public int dwForwardNextHop;
            [MarshalAs(UnmanagedType.U4)]
            public int dwForwardIfIndex;
            [MarshalAs(UnmanagedType.U4)]
            public int dwForwardType;
            [MarshalAs(UnmanagedType.U4)]
            public int dwForwardProto;
            [MarshalAs(UnmanagedType.U4)]
            public int dwForwardAge;
            [MarshalAs(UnmanagedType.U4)]
            public int dwForwardNextHopAS;
            [MarshalAs(UnmanagedType.U4)]
            public int dwForwardMetric1;
            [MarshalAs(UnmanagedType.U4)]
            public int dwForwardMetric2;
            [MarshalAs(UnmanagedType.U4)]
            public int dwForwardMetric3;
            [MarshalAs(UnmanagedType.U4)]
            public int dwForwardMetric4;
            [MarshalAs(UnmanagedType.U4)]
            public int dwForwardMetric5;

            public override int GetHashCode()
            {
                return base.GetHashCode();
            }

            public override bool Equals(object obj)
            {
                if (obj == null)
                {
                    return false;
                }
                try
                {
                    MIB_IPFORWARDROW convObj = (MIB_IPFORWARDROW)obj;
                    if (this.dwForwardDest != convObj.dwForwardDest)
                    {
                        return false;
                    }
                    if (this.dwForwardMask != convObj.dwForwardMask)
                    {
                        return false;
                    }
                    if (this.dwForwardPolicy != convObj.dwForwardPolicy)
                    {
                        return false;
                    }
                    if (this.dwForwardNextHop != convObj.dwForwardNextHop)
                    {
                        return false;
                    }
                    if (this.dwForwardIfIndex != convObj.dwForwardIfIndex)
                    {
                        return false;
                    }
                    if (this.dwForwardType != convObj.dwForwardType)
                    {
                        return false;
                    }
                    if (this.dwForwardProto != convObj.dwForwardProto)
                    {
                        return false;
                    }
                    if (this.dwForwardAge != convObj.dwForwardAge)
                    {
                        return false;
                    }
                    if (this.dwForwardNextHopAS != convObj.dwForwardNextHopAS)
                    {
                        return false;
                    }
                    if (this.dwForwardMetric1 != convObj.dwForwardMetric1)
                    {
                        return false;
                    }
                    if (this.dwForwardMetric2 != convObj.dwForwardMetric2)
                    {
                        return false;
                    }
                    if (this.dwForwardMetric3 != convObj.dwForwardMetric3)
                    {
                        return false;
                    }
                    if (this.dwForwardMetric4 != convObj.dwForwardMetric4)
                    {
                        return false;
                    }
                    if (this.dwForwardMetric5 != convObj.dwForwardMetric5)
                    {
                        return false;
                    }

                    return true;
                }
                catch
                {
                    return false;
                }
            }

            public static bool operator == (MIB_IPFORWARDROW x, MIB_IPFORWARDROW y)
            {
                return x.Equals(y);
            }

            public static bool operator != (MIB_IPFORWARDROW x, MIB_IPFORWARDROW y)
            {
                return !x.Equals(y);
            }
        }

        [StructLayout(LayoutKind.Sequential)]
        public struct MIB_IPADDRTABLE
        {
            public UInt32 _numEntries;
            public nint _table;
        }

        /// <summary>
        /// Returns the first address of the requested family among the DNS entries for the local
        /// host name. An empty host name gives IPAddress.None and a missing family gives null, so
        /// callers can receive either sentinel.
        /// </summary>
        private static IPAddress GetByHost(AddressFamily family)
        {
            string hostName = Dns.GetHostName();
            if (string.IsNullOrEmpty(hostName))
            {
                return IPAddress.None;
            }
            IPHostEntry hostEntry = Dns.GetHostEntry(hostName);

            foreach (IPAddress ip in hostEntry.AddressList)
            {
                if (ip.AddressFamily == family)
                {
                    return ip;
                }
            }
            
            return null;
        }

        /// <summary>
        /// Fallback used whenever the native lookups fail or find nothing; it performs the
        /// host-name DNS lookup.
        /// </summary>
        private static IPAddress GetByDefault(AddressFamily family)
        {
            return GetByHost(family);
        }

        /// <summary>
        /// Example: ip 0x0A000000 and destiny 0x0A141E28 under mask 0xFF000000 both mask to
        /// 0x0A000000, so the result is true.
        /// </summary>
        private static bool IsOnMask(long ip, long mask, long destiny)
        {
            return ((ip & mask) == (destiny & mask));
        }

        /// <summary>
        /// Scans the routing table for the first route whose masked destination contains address.
        /// On a match it writes that route's interface index to ifx2 and returns NO_ERROR. With no
        /// match it sets ifx2 to ifx and returns -1. Native failures throw Win32Exception.
        /// </summary>
        private static int GetOtherByRouting(IPAddress address, uint ifx, out uint ifx2)
        {
            // Check for possible other interface
            int dwSize = 0;
            // Sizing call: with a null buffer, dwSize receives the number of bytes needed. Any
            // result other than ERROR_INSUFFICIENT_BUFFER aborts with a Win32Exception.
            int errorCode = IPHlpAPI32Wrapper.GetIpForwardTable(IntPtr.Zero, ref dwSize, false);
            if (errorCode != ERROR_INSUFFICIENT_BUFFER)
            {
                throw new System.ComponentModel.Win32Exception(errorCode);
            }
            IntPtr pIpForwardTable = IntPtr.Zero;
            try
            {
                // This method owns the buffer and releases it in the finally block, including when
                // the second call or row parsing throws.
                pIpForwardTable = Marshal.AllocCoTaskMem(dwSize);

                errorCode = IPHlpAPI32Wrapper.GetIpForwardTable(pIpForwardTable, ref dwSize, false);
                if (errorCode != NO_ERROR)
                {
                    throw new System.ComponentModel.Win32Exception(errorCode);
                }

                // The table begins with a 32-bit row count, and rows follow immediately at offset
                // 4. Each row is copied out one managed struct size after the previous one.
                int numOfEntries = Marshal.ReadInt32(pIpForwardTable);

                IntPtr pEndRows = new IntPtr(pIpForwardTable.ToInt64() + Marshal.SizeOf(typeof(int)));

                MIB_IPFORWARDROW[] rowsTable = new MIB_IPFORWARDROW[numOfEntries];
                for (int i = 0; i < numOfEntries; i++)
                {
                    rowsTable[i] = (MIB_IPFORWARDROW)Marshal.PtrToStructure(
                        new IntPtr(pEndRows.ToInt64() + (i * Marshal.SizeOf(typeof(MIB_IPFORWARDROW)))),
                        typeof(MIB_IPFORWARDROW));
                }

                // The target's address bytes are read as an int the same way the row fields were
                // read from native memory, so IsOnMask compares values in the same byte layout.
                int dwAddress = BitConverter.ToInt32(address.GetAddressBytes(), 0);
                for (int i =0; i < numOfEntries; i++)
                {
                    int dwForwardDest = rowsTable[i].dwForwardDest;
                    int dwForwardMask = rowsTable[i].dwForwardMask;

                    // Rows are tested in table order and the first match wins. A route with mask 0
                    // therefore matches any address if it comes before a narrower route.
                    if (IsOnMask(dwForwardDest, dwForwardMask, dwAddress))
                    {
                        ifx2 = (uint)rowsTable[i].dwForwardIfIndex;
                        return NO_ERROR;
                    }
                }
            }
            finally
            {
                // FreeCoTaskMem does nothing for IntPtr.Zero, which is the value left if
                // allocation itself threw.
                Marshal.FreeCoTaskMem(pIpForwardTable);
            }
            ifx2 = ifx;
            return -1;
        }

        /// <summary>
        /// Returns the primary address of interface ifx when it has the requested family; otherwise
        /// it falls back to the host-name DNS lookup. Rows become IPAddress through the long
        /// constructor, which yields an IPv4 address, so for other families no row matches and the
        /// fallback decides.
        /// </summary>
        private static IPAddress GetByInterface(uint ifx, AddressFamily family)
        {
            int listSize = 0;
            IntPtr table = IntPtr.Zero;
            int ret = 0;
            // Only listSize from this first call is used, to size the buffer allocated next.
            IPHlpAPI32Wrapper.GetIpAddrTable(IntPtr.Zero, ref listSize, false);
            try
            {
                table = System.Runtime.InteropServices.Marshal.AllocHGlobal(listSize);
                ret = IPHlpAPI32Wrapper.GetIpAddrTable(table, ref listSize, false);
                // Requires success and at least the 4-byte count header before reading rows.
                // Otherwise the loop is skipped and the fallback below runs.
                if (ret == 0 && listSize >= 4)
                {
                    int rows = Marshal.ReadInt32(table);
                    int stride = 0;
                    IntPtr addr = table + 4;
                    while (stride < rows)
                    {
                        MIB_IPADDRROW row = (MIB_IPADDRROW)Marshal.PtrToStructure(addr, typeof(MIB_IPADDRROW));
                        // Both conditions must hold: the row belongs to the chosen interface and
                        // its type word has the primary bit set. Secondary addresses on the same
                        // interface are skipped.
                        if (ifx == row.dwIndex && (row.wType & MIB_IPADDR_PRIMARY) == MIB_IPADDR_PRIMARY)
                        {
                            IPAddress ipAddr = new IPAddress(row.dwAddr);
                            if (ipAddr.AddressFamily == family)
                            {
                                return ipAddr;
                            }
                        }
                        stride++;
                        // Advances by the managed struct size, which must equal the native row
                        // size for each row to line up.
                        addr += Marshal.SizeOf(typeof(MIB_IPADDRROW));
                    }
                }
            }
            finally
            {
                // This finally block also runs after the early return from inside the loop.
                if (table != IntPtr.Zero)
                {
                    Marshal.FreeHGlobal(table);
                }
            }
            return GetByDefault(family);
        }

        /// <summary>
        /// Asks Windows which interface would carry traffic to address, then takes that interface's
        /// primary address. If the result is the family's loopback address, it consults the routing
        /// table for another interface.
        /// </summary>
        private static IPAddress GetByBest(IPAddress address)
        {
            uint ifx;
            AddressFamily family = address.AddressFamily;
            // Takes the first four address bytes, unreordered, as the destination passed to
            // GetBestInterface.
            uint destAddr = BitConverter.ToUInt32(address.GetAddressBytes(), 0);

            int res = IPHlpAPI32Wrapper.GetBestInterface(destAddr, out ifx);
            if (res != NO_ERROR)
            {
                // Any nonzero code from GetBestInterface falls back to DNS instead of throwing.
                return GetByDefault(family);
            }

            IPAddress ipAddress = GetByInterface(ifx, family);
            if ((family == AddressFamily.InterNetwork && IPAddress.Loopback.Equals(ipAddress)) ||
                (family == AddressFamily.InterNetworkV6 && IPAddress.IPv6Loopback.Equals(ipAddress)))
            {
                // ifx is reused as the out argument, so on success it holds the routed interface
                // index. A Win32Exception from the routing scan propagates to the caller.
                int res2 = GetOtherByRouting(address, ifx, out ifx);
                if (res2 == NO_ERROR)
                {
                    return GetByInterface(ifx, family);
                }
            }

            // Also returned when the routing scan found nothing, in which case it may still be a
            // loopback address.
            return ipAddress;
        }

        /// <summary>
        /// Resolves hostname through DNS and keeps the last returned address of the requested
        /// family, because each match overwrites target4. With no match, the DNS fallback supplies
        /// the result. Errors from Dns.GetHostAddresses propagate to the caller.
        /// </summary>
        public static IPAddress GetByBest(string hostname, AddressFamily family)
        {
            IPAddress target;

            IPAddress[] targetIPs = Dns.GetHostAddresses(hostname);
            if (targetIPs == null)
            {
                target = GetByDefault(family);
            }
            else
            {
                IPAddress target4 = null;
                foreach (IPAddress targetIP in targetIPs)
                {
                    if (targetIP.AddressFamily == family)
                    {
                        target4 = targetIP;
                    }
                }

                target = target4 == null ? GetByDefault(family) : GetByBest(target4);
            }

            return target;
        }
    }
}
