/*
 * Sends mail through SendEmail to an in-process netDumbster SMTP server on a free loopback port,
 * then reads the captured message back from it. Also checks that missing server or content is
 * refused and how address lists are reduced to bare addresses.
 */
using System.Linq;
using System.Net;
using System.Net.Sockets;
using Dortarix.Tools.MailUtilities;
using netDumbster.smtp;
using Xunit;

namespace Dortarix.Tools.Tests
{
    public class MailTests
    {
        [Fact]
        public void SendsAMessageThatTheLocalSmtpSinkHolds()
        {
            // Binding to port 0 makes the OS pick a free port, which is read and then released so
            // the SMTP server can bind to it.
            var listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            int port = ((IPEndPoint)listener.LocalEndpoint).Port;
            listener.Stop();
            using (var server = SimpleSmtpServer.Start(port))
            {
                var content = new SendEmailInfo { To = "agent@example.org", Subject = "Queue alert", HTMLBody = "<b>5 waiting</b>" };
                SendEmail.Send("127.0.0.1", "server@example.org", "", "", content, false, port);

                // Single fails unless exactly one message reached the server.
                var mail = server.ReceivedEmail.Single();
                Assert.Equal("Queue alert", mail.Subject);
                Assert.Equal("agent@example.org", mail.ToAddresses.Single().Address);
                Assert.Contains("5 waiting", mail.MessageParts.First().BodyData);
            }
        }

        [Fact]
        public void RefusesAMessageWithNoServerOrContent()
        {
            // Any exception type passes: an empty server name and null content must both be
            // refused.
            Assert.ThrowsAny<System.Exception>(() => SendEmail.Send("", "a@example.org", "", "", new SendEmailInfo()));
            Assert.ThrowsAny<System.Exception>(() => SendEmail.Send("127.0.0.1", "a@example.org", "", "", null));
        }

        [Fact]
        public void EmailAddressesAreTakenWithOrWithoutADisplayName()
        {
            // Entries are split on ";", a quoted display name with an angle-bracket address is cut
            // down to the address, and the results are joined with ", ".
            Assert.Equal("a@example.org, b@example.org", Utility.GetEmailAddresses("a@example.org; \"Bob\" <b@example.org>"));
        }
    }
}
