/*
 * Publishes Greeter, a MarshalForeverBase subclass, on a .NET Remoting TCP channel, registers its
 * URL for client use and calls it through the proxy that RemotingHelper.GetObject returns. The
 * published object and the channel are removed at the end.
 */
using System;
using System.Net;
using System.Net.Sockets;
using System.Runtime.Remoting;
using Dortarix.Tools.Remoting;
using Xunit;

namespace Dortarix.Tools.Tests
{
    public class Greeter : MarshalForeverBase
    {
        public string Greet(string name) { return "hello " + name; }
    }

    public class RemotingTests
    {
        [Fact]
        public void PublishesAnObjectOnTcpAndCallsItThroughAProxy()
        {
            // A free port is taken from the OS by binding to port 0 and then released for the
            // channel.
            var listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            int port = ((IPEndPoint)listener.LocalEndpoint).Port;
            listener.Stop();

            var channel = RemotingHelper.TCPChannelRegister("127.0.0.1", port, "test-tcp");
            var greeter = new Greeter();
            // The URI "greeter" is the one the client URL below points to.
            RemotingServices.Marshal(greeter, "greeter");
            RemotingHelper.ClientRegister(typeof(Greeter), "tcp://127.0.0.1:" + port + "/greeter");

            var proxy = (Greeter)RemotingHelper.GetObject(typeof(Greeter));
            Assert.Equal("hello world", proxy.Greet("world"));
            Assert.EndsWith("greeter", RemotingHelper.GetURLForObject(greeter));
            // A type that was never registered for client use gives a RemotingException.
            Assert.Throws<RemotingException>(() => RemotingHelper.GetObject(typeof(RemotingTests)));
            RemotingServices.Disconnect(greeter);
            // Channel registrations are process-wide, so the channel is unregistered here.
            System.Runtime.Remoting.Channels.ChannelServices.UnregisterChannel(channel);
        }
    }
}
