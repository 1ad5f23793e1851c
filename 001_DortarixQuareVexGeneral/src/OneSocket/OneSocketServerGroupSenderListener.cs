using System.Collections.Generic;
using System.Linq;
using Dortarix.Tools;
using System.Net;
using System.Net.Sockets;

namespace Dortarix.QuareVex.General.OneSocket
{
    /// <summary>
    /// Communicates with a group of components using OneSocket communication protocol.
    /// </summary>
    public class OneSocketServerGroupSenderListener : OneSocketServerGroupSender
    {
        /// <summary>
        /// Constructor that connects immediatly
        /// </summary>
        /// <param name="endPoints">The end points to connect to.</param>
        /// <param name="connectionIdentifier">End connection unique identifier</param>
        public OneSocketServerGroupSenderListener(string connectionIdentifier, OneSocket.FireAndForgetDelegate fireAndForget, EntityType to, params IPEndPoint[] endPoints):base(to)
        {
            // If the base constructor already set Inited, the end points and senders from the
            // earlier setup are kept and these arguments are ignored.
            if (this.Inited)
            {
                return;
            }

            this.Inited = true;
            // Scope IDs are removed so that two spellings of the same IPv6 address compare as one
            // key in OneSocketSenders.
            this.ActiveEndPoints = new List<IPEndPoint>(endPoints).ConvertAll(endPoint => endPoint.RemoveScopeID());
            this.AllEndPoints = this.ActiveEndPoints.ToArray();
            foreach (var endPoint in this.AllEndPoints)
            {
                // An end point listed twice, or already holding a sender, keeps its first sender
                // and never gets a second connection.
                if(!OneSocketSenders.ContainsKey(endPoint))
                    this.OneSocketSenders.Add(endPoint, new OneSocketServerSenderListener(to, endPoint, fireAndForget, connectionIdentifier));
            }
        }

    }
}
