using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using BackEndStandIn;
using Dortarix.QuareVex.General.DBChange;
using Dortarix.QuareVex.General.Remoting;
using Dortarix.QuareVex.General.Serialization.EventValues;
using Dortarix.QuareVex.General.Serialization.Proxys;
using Dortarix.QuareVex.General.Storage.Location;
using Dortarix.QuareVex.General.ThreadPool;
using Dortarix.QuareVex.General.Trace;
using Dortarix.Tools;
using Dortarix.Tools.Trace;
using Xunit;

namespace Dortarix.QuareVex.General.Tests
{
    /// <summary>The notifier side of a client domain: what its handlers received.</summary>
    public static class Listener
    {
        /// <summary>
        /// Shared by every handler in the client domain and locked on each access; entries are
        /// "type:sequenceNumber" strings.
        /// </summary>
        public static readonly List<string> Delivered = new List<string>();
        public static Entity Entity;
        public static EventSorter Sorter;
        public static Trace.TraceClient Tracer;

        private static void Record(object sender, NotifierServiceEventArgs e)
        {
            lock (Delivered)
            {
                Delivered.Add(e.EventType + ":" + e.SequenceNumber);
            }
        }

        /// <summary>The events received of the given types, in the order they arrived.</summary>
        public static string Received(int[] types)
        {
            lock (Delivered)
            {
                // Matching the type followed by a colon keeps type 500 from picking up entries of
                // type 5000. With Delivered "500:1", "501:2", "500:3" and types {500}, this gives
                // "500:1 500:3".
                return string.Join(" ", Delivered.Where(d => types.Any(t => d.StartsWith(t + ":"))));
            }
        }

        public static int StartSorter(int[] types)
        {
            Sorter = new EventSorter(new Entity(Remoting.SubscriberType.NonRedundantObjectRef, null), null);
            foreach (int type in types)
            {
                Sorter.AddNotificationHandler(Record, type);
            }
            Sorter.RegisterEntity(Node.LocationStorage.NotifierService, TimeSpan.FromMinutes(1));
            // A result is needed only because Isolated.Run takes a Func; the other helpers return
            // 0 for the same reason.
            return 0;
        }

        public static int StartEntity(int type)
        {
            Entity = new Entity(Remoting.SubscriberType.NonRedundantObjectRef, null);
            Entity.AddNotifierServiceEventHandler(new RemoteCallBackHandler(Record), type);
            Entity.RegisterEntity(Node.LocationStorage.NotifierService);
            return 0;
        }

        public static int StopEntity()
        {
            Entity.UnregisterEntity(Node.LocationStorage.NotifierService, false);
            return 0;
        }

        /// <summary>Sends one event of type Item1, sequence Item2, number Item3 through the notifier.</summary>
        public static int Send(Tuple<int, int, int> typeSequenceNumber)
        {
            // The three values come in one Tuple because Isolated.Run passes a single argument. As
            // in EventSorterTests, the Sequencer gets Item3 - 1 and the event is recorded under
            // Item3.
            new NotifierServiceProxy((int)EntityType.NotifierProcess).SendNotification(
                new NotifierServiceEventArgs(typeSequenceNumber.Item1, null, (string)null, new Sequencer(typeSequenceNumber.Item2, typeSequenceNumber.Item3 - 1)));
            return 0;
        }

        public static int SendContext(Tuple<int, object, string> typeValueContext)
        {
            // No Sequencer here: these events carry a value and a context string, which the trace
            // profile and location tests use.
            new NotifierServiceProxy((int)EntityType.NotifierProcess).SendNotification(
                new NotifierServiceEventArgs(typeValueContext.Item1, typeValueContext.Item2, typeValueContext.Item3));
            return 0;
        }
    }

    /// <summary>
    /// Each test class gets a stand-in and a client of its own from OneSocketFixture.
    /// </summary>
    public class NotifierTests : IClassFixture<OneSocketFixture>
    {
        private readonly OneSocketFixture fixture;

        public NotifierTests(OneSocketFixture fixture)
        {
            this.fixture = fixture;
        }

        /// <summary>
        /// Polls the client until the filtered events equal expected or the 10 s of Eventually run
        /// out. It returns the last string read, so a failing Assert.Equal shows what actually
        /// arrived rather than a bare false.
        /// </summary>
        private string WaitFor(string expected, params int[] types)
        {
            string received = null;
            Isolated.Eventually(() => (received = fixture.Client.Run(Listener.Received, types)) == expected);
            return received;
        }

        [Fact]
        public void TheSorterDeliversEachTypeInSequenceOrderAndReleasesAGapOnItsTimer()
        {
            fixture.Client.Run(Listener.StartSorter, new[] { 500, 501 });
            // Sequence 1 runs across both types: 500:3 arrives first and waits for number 2, which
            // is the 501 event, while 500:1 goes out as soon as it comes.
            foreach (var e in new[] { Tuple.Create(500, 1, 3), Tuple.Create(500, 1, 1), Tuple.Create(501, 1, 2) })
            {
                fixture.Client.Run(Listener.Send, e);
            }
            Assert.Equal("500:1 501:2 500:3", WaitFor("500:1 501:2 500:3", 500, 501));

            // number 5 of the sequence never comes: 6 waits, then the timer lets it out
            fixture.Client.Run(Listener.Send, Tuple.Create(500, 1, 4));
            fixture.Client.Run(Listener.Send, Tuple.Create(500, 1, 6));
            Assert.Equal("500:1 501:2 500:3 500:4", WaitFor("500:1 501:2 500:3 500:4", 500, 501));
            // After one second number 6 must still be held behind the missing 5; the next WaitFor
            // then allows up to 10 s for the sorter's timer to release it.
            Thread.Sleep(1000);
            Assert.Equal("500:1 501:2 500:3 500:4", fixture.Client.Run(Listener.Received, new[] { 500, 501 }));
            Assert.Equal("500:1 501:2 500:3 500:4 500:6", WaitFor("500:1 501:2 500:3 500:4 500:6", 500, 501));
        }

        [Fact]
        public void AnUnregisteredEntityGetsNothingMore()
        {
            fixture.Client.Run(Listener.StartEntity, 700);
            fixture.Client.Run(Listener.Send, Tuple.Create(700, -1, 0));
            Assert.Equal("700:0", WaitFor("700:0", 700));
            fixture.Client.Run(Listener.StopEntity);
            fixture.Client.Run(Listener.Send, Tuple.Create(700, -1, 0));
            // The second send can only be shown lost by waiting, so it gets a second to arrive
            // before the count is checked.
            Thread.Sleep(1000);
            Assert.Equal("700:0", fixture.Client.Run(Listener.Received, new[] { 700 }));
        }

        /// <summary>
        /// Static so that the delegate handed to Isolated.Run captures nothing; it registers entity
        /// 0 with an empty handler list and reports how the callback came back.
        /// </summary>
        public static string RegisterThroughTheAsynchronousForm()
        {
            return Isolated.CallbackOutcome(callback => new NotifierServiceProxy((int)EntityType.NotifierProcess).RegisterEntityAsync(callback,
                new EntityID(0), new List<NotifierServiceEventHandlerContext>()));
        }

        [Fact]
        public void TheAsynchronousRegistrationAnswersItsCallback()
        {
            Assert.Equal("answered", fixture.Client.Run(RegisterThroughTheAsynchronousForm));
        }

        public static Level StartTraceClient()
        {
            Listener.Tracer = new Trace.TraceClient("reporter", (int)EntityType.QuareVexScriptEngine, Node.LocationStorage.BaseService, Node.LocationStorage.NotifierService, null);
            return Listener.Tracer.Parameters.level;
        }

        [Fact]
        public void TraceClientReportsItsMemoryAndFollowsProfileChanges()
        {
            Assert.Equal(Level.Info, fixture.Client.Run(StartTraceClient));
            fixture.Client.Run(() => { Listener.Tracer.WriteAll(Level.Info, "remember this line"); Listener.Tracer.Report(); return 0; });
            // Passes once the server holds a dump keyed "reporter" whose text contains the line
            // written just before Report.
            Assert.True(Isolated.Eventually(() => fixture.Server.Run(() => { lock (Node.StandIn.BaseService.Dumps) return Node.StandIn.BaseService.Dumps.Values.Any(d => d.Key == "reporter" && d.Value.Contains("remember this line")); })), "report");

            // the profile changes on the server; the notifier tells the client to read it again
            fixture.Server.Run(() => { Node.StandIn.BaseService.Settings.TraceProfiles[2005].level = Level.Verbose; return 0; });
            Assert.True(Isolated.Eventually(() =>
            {
                // The UpdateProfile event with context "2005" is sent on every poll until the
                // client's level reads Verbose, so an event handled before the server change is
                // seen does not fail the test.
                fixture.Client.Run(Listener.SendContext, Tuple.Create((int)DBChangeOperation.UpdateProfile, (object)null, "2005"));
                return fixture.Client.Run(() => Listener.Tracer.Parameters.level) == Level.Verbose;
            }), "profile");
        }

        public static int StartReconfigurator(bool periodic)
        {
            WorkDispatcher.InitWorkDispatcher(4, 2, 16, 500, 2);
            // a stale location for the server manager, as if it had moved
            Node.LocationStorage.UpdateSystemLocation("Data Source=127.0.0.1", "", new Hashtable { { 2006, new StandInComponent(2006, "http://127.0.0.1:1/") } });
            if (periodic)
            {
                // Nothing prompts this reconfigurator but its own timer, which the test relies on
                // to restore the location.
                new LocationStorageReconfiguratorPeriodic<LocationStorage>(Node.LocationStorage, "periodic", false, null, 300, System.Threading.Timeout.Infinite);
            }
            else
            {
                var reconfigurator = new LocationStorageReconfiguratorNotifier<LocationStorage>(Node.LocationStorage, "notified", false, null);
                // Waits until the reconfigurator's entity has an identity, so the test's event
                // 3000 is sent only after that.
                Isolated.Eventually(() => reconfigurator.ReconfiguratorEntity != null && reconfigurator.ReconfiguratorEntity.GetEntityID().hasIdentity);
            }
            // Read straight after the stale update, so it is 1 here; the test expects that value
            // before any reload.
            return Node.LocationStorage.GetComponentIPEndPoint(2006, IPVersion.IPv4)[0].Port;
        }

        /// <summary>
        /// In the context of the stand-in's instance "sales": its NAT flag, provisioning connection
        /// and server manager port, after giving it a stale server manager location when stale is set.
        /// </summary>
        public static string InSalesInstance(bool stale)
        {
            // The finally block puts the domain back in the system context, so later calls into
            // this domain are not left in the "sales" instance even if a read throws.
            HostingHelper.SetInstanceContext("sales");
            try
            {
                if (stale)
                {
                    Node.LocationStorage.UpdateLocation(Node.LocationStorage.BaseService.GetInstance("sales"), new Hashtable { { 2006, new StandInComponent(2006, "http://127.0.0.1:1/") } });
                }
                return Node.LocationStorage.NAT + " " + Node.LocationStorage.DBProvisioningConnection + " " + Node.LocationStorage.GetComponentIPEndPoint(2006, IPVersion.IPv4)[0].Port;
            }
            finally
            {
                HostingHelper.SetSystemContext();
            }
        }

        [Fact]
        public void TheReconfiguratorsReloadLocationsOnEvent3000AndOnTheirTimer()
        {
            // The real port of component 2006 is read before anything goes stale; it is the value
            // both reconfigurators must restore.
            int realPort = fixture.Client.Run(() => Node.LocationStorage.GetComponentIPEndPoint(2006, IPVersion.IPv4)[0].Port);
            Assert.Equal("True Data Source=127.0.0.1;Initial Catalog=Sales 1", fixture.Client.Run(InSalesInstance, true));
            Assert.Equal(1, fixture.Client.Run(StartReconfigurator, false));
            // Event 3000 carries a LocationChanged value with an empty node list, and the test
            // expects its arrival to make the notified reconfigurator reload.
            fixture.Client.Run(Listener.SendContext, Tuple.Create(3000, (object)new ComponentLocationChangedEventValue(Event.ComponentLocation.LocationChanged, new List<INodeInfo>()), (string)null));
            Assert.True(Isolated.Eventually(() => fixture.Client.Run(() => Node.LocationStorage.GetComponentIPEndPoint(2006, IPVersion.IPv4)[0].Port) == realPort));
            // each instance of the base service is reconfigured too
            Assert.True(Isolated.Eventually(() => fixture.Client.Run(InSalesInstance, false).EndsWith(" " + realPort)));

            // Making the location stale again and starting the periodic reconfigurator, with no
            // event sent, leaves only its timer to bring the real port back.
            Assert.Equal(1, fixture.Client.Run(StartReconfigurator, true));
            Assert.True(Isolated.Eventually(() => fixture.Client.Run(() => Node.LocationStorage.GetComponentIPEndPoint(2006, IPVersion.IPv4)[0].Port) == realPort));
        }
    }
}
