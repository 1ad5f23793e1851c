/*
 * Runs a client demo that configures remoting and the socket layer as the script engine component,
 * then reads and writes data through service, session and supervisor proxies addressed to the SM
 * component. It also shows an event sorter delivering out-of-order notifications in sequence
 * order. Setup comes before any proxy is used, and OneSocket.Terminate runs in finally so the
 * socket layer is shut down even when a step throws.
 */
using System;
using System.Threading;
using Dortarix.QuareVex.General;
using Dortarix.QuareVex.General.OneSocket;
using Dortarix.QuareVex.General.Remoting;
using Dortarix.QuareVex.General.Serialization.Proxys;
using Dortarix.QuareVex.General.Storage.Location;
using Dortarix.Tools;
using Dortarix.Tools.Remoting;

namespace GeneralExample
{
    /// <summary>
    /// A client of the back-end servers (run the stand-in first): it finds them through the base
    /// service named in App.config, then works through the proxies.
    /// </summary>
    public static class Program
    {
        public static int Main(string[] args)
        {
            RemotingHelper.Configure(AppDomain.CurrentDomain.SetupInformation.ConfigurationFile);
            HostingHelper.SetSystemContext();
            var locationStorage = new LocationStorage((int)EntityType.QuareVexScriptEngine);
            OneSocket.Configure(EntityType.QuareVexScriptEngine, locationStorage, AsyncHelper.FireAndForget);
            try
            {
                var service = new ServiceDataProxy(12, (int)EntityType.QuareVexSM);
                Console.WriteLine("service 12 name: " + service.ServiceName);

                var session = new SessionDataProxy(55, (int)EntityType.QuareVexSM);
                session.AddData("customer", "ACME-42");
                Console.WriteLine("session 55 data bag, customer: " + session.GetData("customer"));

                var supervisor = new SupervisorProxy(7, (int)EntityType.QuareVexSM);
                using (var done = new ManualResetEvent(false))
                {
                    supervisor.SetReadyForHelp(new RemoteCallBackHandler((source, state, result) =>
                    {
                        Console.WriteLine("supervisor 7 callback: " + result.Value);
                        done.Set();
                    }, true), null);
                    // Waits at most ten seconds; if the callback never comes, the program still
                    // goes on and prints whatever readiness the proxy reports.
                    done.WaitOne(10000);
                }
                Console.WriteLine("supervisor 7 readiness: " + supervisor.ReadinessState);

                // events of one sequence, sent out of order, delivered in order
                var sorter = new EventSorter(new Entity(SubscriberType.NonRedundantObjectRef, null), null);
                using (var all = new CountdownEvent(3))
                {
                    // The handler is registered for event type 500, the same type the
                    // notifications below are sent with.
                    sorter.AddNotificationHandler((sender, e) =>
                    {
                        Console.WriteLine("delivered: event " + e.EventType + ", sequence number " + e.SequenceNumber + ", value " + e.EventValue);
                        all.Signal();
                    }, 500);
                    sorter.RegisterEntity(locationStorage.NotifierService, TimeSpan.FromMinutes(1));
                    foreach (int number in new[] { 3, 1, 2 })
                    {
                        Console.WriteLine("sent: sequence number " + number);
                        // The Sequencer gets number minus one, so sending 3, 1 and 2 passes 2, 0
                        // and 1 to it.
                        locationStorage.NotifierService.SendNotification(new NotifierServiceEventArgs(500, "step " + number, (string)null, new Sequencer(1, number - 1)));
                    }
                    // Each delivered event signals the countdown once; the wait ends after three
                    // deliveries or ten seconds, whichever comes first.
                    all.Wait(10000);
                }
                sorter.Dispose();
            }
            finally
            {
                OneSocket.Terminate();
            }
            return 0;
        }
    }
}
