using Dortarix.Tools;
using System.Net;
using System.Net.Sockets;

namespace Dortarix.QuareVex.General.OneSocket
{
    /// <summary>
    /// Sends messages from a component to another component using OneSocket communication protocol.
    /// </summary>
    public class OneSocketServerSenderListener : OneSocketServerSender
    {
        private OneSocket.FireAndForgetDelegate FireAndForget = null;
        private OneSocketListener Listener;

        /// <summary>
        /// Constructor that connects immediately
        /// </summary>
        /// <param name="toEntity">Entity that components instance it is going to connect to</param>
        /// <param name="endPoint">The end point to connect to.</param>
        /// <param name="connectionIdentifier">End connection unique identifier</param>
        public OneSocketServerSenderListener(EntityType toEntity, IPEndPoint endPoint, OneSocket.FireAndForgetDelegate fireAndForget, string connectionIdentifier) : base(toEntity, endPoint, connectionIdentifier)
        {
            this.FireAndForget = fireAndForget;
        }
        
        /// <summary>
        /// Starts the connection thread
        /// </summary>
        /// <returns></returns>
        protected override TcpClient StartConnection()
        {
            // A reconnect replaces the listener; the old one is disposed first so that it stops
            // reading from the previous client.
            if (this.Listener != null)
            {
                this.Listener.Dispose();
            }
            // The new listener is always built on the client just opened, so replies arrive on the
            // same connection the sender uses.
            var tcpClient = base.StartConnection();
            this.Listener = new OneSocketListener(ToEntity, tcpClient, this.FireAndForget);
            return tcpClient;

        }
    }
}
