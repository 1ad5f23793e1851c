/*
 * Normalises an endpoint for use as a lookup key. For IPv6 it sets the scope ID to zero and
 * returns a new endpoint with the same port, so two addresses that differ only by scope compare
 * equal. IPv4 endpoints and null are returned unchanged.
 */
using Dortarix.Tools.Network;
using System.Net;
using System.Net.Sockets;

namespace Dortarix.QuareVex.General.OneSocket
{
    public static class OneSocketExtensionMethods
    {
        public static IPEndPoint RemoveScopeID(this IPEndPoint endPoint)
        {
            // Always remove ScopeID
            if (endPoint != null && endPoint.AddressFamily == AddressFamily.InterNetworkV6)
            {
                var address = endPoint.Address;
                address.ScopeId = 0;
                return new IPEndPoint(address, endPoint.Port);
            }
            return endPoint;
        }
    }
}
