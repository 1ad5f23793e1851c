using System.Net.Sockets;

namespace Dortarix.Tools.Network
{
    /// <summary>
    /// Generic abstract base class for IP range checking.
    /// </summary>
    public abstract class IPRange
    {
        /// <summary>
        /// Check if the specified IP address is falls inside the range.
        /// </summary>
        /// <param name="ip">The IP address to check.</param>
        /// <returns>Returns true if the IP address falls inside the range, false otherwise.</returns>
        public abstract bool IsInRange(string ip);
    }
}
