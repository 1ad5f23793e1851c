/*
 * Checks IPv4 and IPv6 range patterns whose groups may hold bracketed numeric ranges, together
 * with NetworkHelper utilities and the NormalizeIP and ToIPVersion extensions. Range tests probe
 * each end of a bracketed range and malformed input.
 */
using System;
using System.Net;
using System.Net.Sockets;
using Dortarix.Tools.ExtensionMethods;
using Dortarix.Tools.Network;
using Xunit;

namespace Dortarix.Tools.Tests
{
    public class NetworkTests
    {
        [Fact]
        public void IPv4RangeMatchesInclusiveGroupLimits()
        {
            // The bracketed limits are inclusive at both ends, and the other groups must match
            // literally.
            var range = new IPv4Range("10.0.[1-3].[10-20]");
            Assert.True(range.IsInRange("10.0.1.10"));
            Assert.True(range.IsInRange("10.0.3.20"));
            Assert.False(range.IsInRange("10.0.4.10"));
            // 9 is one below the last group's lower limit.
            Assert.False(range.IsInRange("10.0.2.9"));
            // A three-group address and null are reported as out of range instead of throwing.
            Assert.False(range.IsInRange("10.0.2"));
            Assert.False(range.IsInRange(null));
            // 300 cannot fit in an IPv4 group, and a pattern with only three groups is also
            // refused.
            Assert.Throws<ArgumentOutOfRangeException>(() => new IPv4Range("10.0.[1-300].1"));
            Assert.Throws<ArgumentOutOfRangeException>(() => new IPv4Range("10.0.1"));
        }

        [Fact]
        public void IPv6RangeExpandsShortFormsAndBrackets()
        {
            // "::" expands to the missing zero groups and [a-f] is a hexadecimal range, so leading
            // zeros and surrounding brackets in the tested address do not matter.
            var range = new IPv6Range("2001:db8::[a-f]");
            Assert.True(range.IsInRange("2001:0db8:0:0:0:0:0:000a"));
            Assert.True(range.IsInRange("[2001:db8::f]"));
            // Hex 10 is above f.
            Assert.False(range.IsInRange("2001:db8::10"));
            Assert.False(range.IsInRange("2001:db9::a"));
        }

        [Fact]
        public void LocalAddressesAndNumbers()
        {
            Assert.True(NetworkHelper.IsLocal("127.0.0.1"));
            Assert.True(NetworkHelper.IsLocal("localhost"));
            Assert.False(NetworkHelper.IsLocal("192.0.2.1"));
            Assert.Contains("[::1]", NetworkHelper.getLocalIPs());
            Assert.Equal(IPAddress.Parse("10.1.2.3"), NetworkHelper.NumberToIP(NetworkHelper.IPToNumber("10.1.2.3")));
            // NormalizeIP collapses the zero groups and wraps IPv6 in brackets by default; false
            // leaves the brackets off, and a host name comes back unchanged.
            Assert.Equal("[::1]", "0:0::1".NormalizeIP());
            Assert.Equal("::1", "::1".NormalizeIP(false));
            Assert.Equal("host", "host".NormalizeIP());
            Assert.Equal(IPVersion.IPv6, AddressFamily.InterNetworkV6.ToIPVersion());
            // a host with no address of the asked family falls back to this machine's own
            Assert.Null(Record.Exception(() => IPHelper.GetByBest("127.0.0.1", AddressFamily.InterNetworkV6)));

            var listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            // The port stays bound by the live listener while it is checked.
            Assert.True(NetworkHelper.IsTcpPortInUse(((IPEndPoint)listener.LocalEndpoint).Port));
            listener.Stop();
        }
    }
}
