/*
 * Exercises OneSocket messaging across separate Isolated domains. One domain hosts a StandIn back
 * end started from generated settings. Another configures a client, either from a LocationStorage
 * read over remoting or from explicit end points. Assertions run as delegates inside those domains
 * through Isolated.Run. Node keeps each domain's state in static fields, so a start method must
 * run in a domain before any delegate that reads StandIn or LocationStorage, and Node.Stop must
 * run before the domain is disposed. OneSocketFixture shares one server/client pair across the
 * OneSocketTests facts, while OneSocketTopologyTests builds fresh domains inside each fact.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.Threading;
using BackEndStandIn;
using Dortarix.QuareVex.General.OneSocket;
using Dortarix.QuareVex.General.Remoting;
using Dortarix.QuareVex.General.Serialization.Proxys;
using Dortarix.QuareVex.General.Storage.Location;
using Dortarix.QuareVex.General.ThreadPool;
using Dortarix.Tools;
using Dortarix.Tools.Remoting;
using Xunit;

namespace Dortarix.QuareVex.General.Tests
{
    /// <summary>What one isolated domain holds between calls.</summary>
    public static class Node
    {
        /// <summary>
        /// Set by StartStandIn and read by later delegates run in the same domain, such as the
        /// broadcast checks that call StandIn.Handler.GetData.
        /// </summary>
        public static StandIn StandIn;
        /// <summary>
        /// Set by StartClient and read by later delegates in the client domain, as in
        /// LocationStorageReadsTheStandInsBaseService.
        /// </summary>
        public static LocationStorage LocationStorage;
        public static int Calls;

        public static int StartStandIn(string settingsPath)
        {
            StandIn = new StandIn();
            StandIn.Start(settingsPath);
            return 0;
        }

        /// <summary>
        /// A client as the product's programs start one: the base service named by a remoting
        /// client setting, then OneSocket configured from the LocationStorage that reads it.
        /// listen = false makes it a two-way client with no listener.
        /// </summary>
        public static int StartClient(Tuple<int, bool> remotingPortAndListen)
        {
            RemotingHelper.TCPChannelRegister("127.0.0.1", 0, "client");
            RemotingHelper.ClientRegister(typeof(IBaseService), "tcp://127.0.0.1:" + remotingPortAndListen.Item1 + "/" + StandIn.BaseServiceUri);
            HostingHelper.SetSystemContext();
            // Created after the remoting client is registered, because this storage reads its
            // settings through that base service.
            LocationStorage = new LocationStorage((int)EntityType.QuareVexScriptEngine);
            // Item2 true configures OneSocket with FireAndForget, which the fixture uses; false
            // configures a two-way socket with no listener, which
            // ATwoWayClientIsCalledBackOnItsOwnSocket checks.
            if (remotingPortAndListen.Item2)
            {
                OneSocket.OneSocket.Configure(EntityType.QuareVexScriptEngine, LocationStorage, AsyncHelper.FireAndForget);
            }
            else
            {
                OneSocket.OneSocket.ConfigureTwoWaySocket(IPVersion.IPv4, LocationStorage);
            }
            return 0;
        }

        public static int Stop()
        {
            OneSocket.OneSocket.Terminate();
            if (StandIn != null)
            {
                StandIn.Stop();
            }
            return 0;
        }

        /// <summary>
        /// Counts runs of the chain's final delegate; it is incremented with Interlocked because
        /// callbacks may run on other threads.
        /// </summary>
        public static int FinalCalls;

        /// <summary>
        /// Runs a two-stone callback chain, the last stone a single-invocation local delegate,
        /// then calls that last stone again: the second call finds no object.
        /// </summary>
        public static string CallbackChainInvokedOnce()
        {
            // The true argument makes this last stone single-invocation, per the summary above.
            var chain = new RemoteCallBackHandler((source, state, result) => Interlocked.Increment(ref FinalCalls), true);
            RemoteCallBackHandler rest = null;
            // The middle stone saves the remaining chain in rest, then forwards with state
            // "middle:first" on the first run.
            chain.AddStone(new LocalStackedHandler(new CallBackWrapper((source, state, result, stack) => { rest = stack; stack.CallBackFunction(source, "middle:" + state, result, true); }).CallBackFunction));
            // First run: the middle stone forwards once, so the final delegate runs and FinalCalls
            // becomes 1.
            chain.CallBackFunction(null, "first", null, true);
            string second;
            try
            {
                // Invoking the saved rest again is expected to throw
                // OneSocketRemoteObjectNotFoundException, because the single-use delegate has
                // already been consumed.
                rest.CallBackFunction(null, "again", null, true);
                second = "invoked";
            }
            catch (OneSocketRemoteObjectNotFoundException)
            {
                second = "not found";
            }
            // The expected outcome is "1 not found"; "invoked" or a count above 1 means the final
            // stone answered twice.
            return FinalCalls + " " + second;
        }

        /// <summary>Sets supervisor 7 ready and returns what its callback received.</summary>
        public static string SupervisorReadyThroughCallback()
        {
            object received = null;
            using (var done = new ManualResetEventSlim())
            {
                var supervisor = new SupervisorProxy(7, (int)EntityType.QuareVexSM);
                // The callback stores result.Value and releases the event.
                supervisor.SetReadyForHelp(new RemoteCallBackHandler((source, state, result) => { received = result.Value; done.Set(); }, true), null);
                // The wait is bounded at 20 seconds; on timeout, received stays null and the
                // returned string begins with "/".
                done.Wait(TimeSpan.FromSeconds(20));
                // Readiness is read after the callback has fired, so both halves should read
                // "ReadyForHelp".
                return received + "/" + supervisor.ReadinessState;
            }
        }
    }

    /// <summary>An object the server publishes on OneSocket by id.</summary>
    public class Greeter : OneSocketRemoteObject
    {
        /// <summary>
        /// Called by name through SyncRequest in ARemoteObjectIsCalledByItsID, with the object
        /// located by its ObjectID.
        /// </summary>
        public string Greet(string name)
        {
            return "hello " + name;
        }
    }

    /// <summary>
    /// Through IClassFixture, xUnit builds one instance for all OneSocketTests facts. The server
    /// and client domains, and their ports, are therefore shared and must stay usable after each
    /// fact.
    /// </summary>
    public sealed class OneSocketFixture : IDisposable
    {
        public readonly Isolated Server = new Isolated("server");
        public readonly Isolated Client = new Isolated("client");
        public readonly int RemotingPort = Isolated.FreePort();
        public readonly int ServerPort = Isolated.FreePort();

        public OneSocketFixture()
        {
            Server.Run(Node.StartStandIn, Isolated.StandInSettings(RemotingPort, ServerPort, Isolated.FreePort()));
            Client.Run(Node.StartClient, Tuple.Create(RemotingPort, true));
        }

        public void Dispose()
        {
            // Both domains are stopped, client first, before either is disposed.
            Client.Run(Node.Stop);
            Server.Run(Node.Stop);
            Client.Dispose();
            Server.Dispose();
        }
    }

    public class OneSocketTests : IClassFixture<OneSocketFixture>
    {
        private readonly OneSocketFixture fixture;

        public OneSocketTests(OneSocketFixture fixture)
        {
            this.fixture = fixture;
        }

        [Fact]
        public void LocationStorageReadsTheStandInsBaseService()
        {
            // The expected end point and connection string come from the settings the fixture
            // handed to StandInSettings.
            Assert.Equal("127.0.0.1:" + fixture.ServerPort, fixture.Client.Run(() => Node.LocationStorage.GetComponentIPEndPoint((int)EntityType.QuareVexSM, IPVersion.IPv4)[0].ToString()));
            Assert.Equal("Data Source=127.0.0.1;Initial Catalog=System", fixture.Client.Run(() => Node.LocationStorage.DBSystemConnection));
            Assert.Equal(IPVersion.IPv4, fixture.Client.Run(() => Node.LocationStorage.SystemIPVersion));
        }

        [Fact]
        public void ProxiesRoundTripThroughTheStandIn()
        {
            Assert.Equal("Sales", fixture.Client.Run(() => new ServiceDataProxy(12, (int)EntityType.QuareVexSM).ServiceName));
            Assert.Equal(30, fixture.Client.Run(() => new ServiceDataProxy(12, (int)EntityType.QuareVexSM).WrapUpTimeOut));
            Assert.Equal("ACME", fixture.Client.Run(() =>
            {
                var bag = new SessionDataProxy(55, (int)EntityType.QuareVexSM);
                // Data added through the session proxy for session 55 is read back through the
                // same proxy.
                bag.AddData("customer", "ACME");
                return (string)bag.GetData("customer");
            }));
            Assert.Equal("ReadyForHelp/ReadyForHelp", fixture.Client.Run(Node.SupervisorReadyThroughCallback));
        }

        [Fact]
        public void TheStatisticsProxyGetsTheProvidersTableFromTheServer()
        {
            Assert.Equal("7,8 Name", fixture.Client.Run(() =>
            {
                var provider = new Statistics.DataProvider.TeamStatisticalDataProvider { DataProviderIds = new List<int> { 7, 8 } };
                provider.SetSDPVariable(Statistics.DataProvider.SDPVariable.Name, true);
                var table = new StatisticsServiceProxy().RunStatisticalDataProvider(provider);
                // Row IDs are joined in order, and Skip(1) drops the first column, so selecting
                // only Name gives "7,8 Name".
                return string.Join(",", table.DataTableRows.Cast<System.Data.DataRow>().Select(r => r[table.IDsColumnName])) + " " + string.Join(",", table.DataTable.Columns.Cast<System.Data.DataColumn>().Skip(1).Select(c => c.ColumnName));
            }));
        }

        [Fact]
        public void PingAndServerExceptionsReachTheCaller()
        {
            // Ping only has to return without throwing.
            Assert.Equal(0, fixture.Client.Run(() => { OneSocketSender.Connect(EntityType.QuareVexSM).Ping(); return 0; }));
            // no IPv6 sender is configured: Connect falls back to the preferred version's
            Assert.Equal(0, fixture.Client.Run(() => { OneSocketSender.Connect((int)EntityType.QuareVexSM, new IPEndPoint(IPAddress.IPv6Loopback, 1)).Ping(); return 0; }));
            var error = Assert.Throws<ArgumentException>(() => fixture.Client.Run(() => new ServiceDataProxy(99, (int)EntityType.QuareVexSM).ServiceName));
            Assert.Contains("99", error.Message);
        }

        [Fact]
        public void ARemoteObjectIsCalledByItsID()
        {
            // The Greeter is created in the server domain, and only its ID string crosses to the
            // client.
            string id = fixture.Server.Run(() => new Greeter().ObjectID);
            // a remote object lives on one server, so it is reached through that server's sender
            Assert.Equal("hello Ann", fixture.Client.Run(idAndPort =>
                (string)OneSocketSender.Connect((int)EntityType.QuareVexSM, new IPEndPoint(IPAddress.Loopback, idAndPort.Item2))
                    .SyncRequest(idAndPort.Item1, typeof(Greeter).AssemblyQualifiedName, "Greet", new object[] { "Ann" }), Tuple.Create(id, fixture.ServerPort)));
        }

        [Fact]
        public void ACallbackChainReachesItsSingleUseDelegateOnce()
        {
            // "1" means the final delegate ran once; "not found" means the repeat call threw.
            Assert.Equal("1 not found", fixture.Client.Run(Node.CallbackChainInvokedOnce));
        }

        [Fact]
        public void ADebugCommandRetunesTheServersWorkDispatcher()
        {
            fixture.Client.Run(port =>
            {
                // The cast is needed because DebugCommand is called on OneSocketServerSender.
                var sender = (OneSocketServerSender)OneSocketSender.Connect((int)EntityType.QuareVexSM, new IPEndPoint(IPAddress.Loopback, port));
                // The command is a semicolon-separated path that sets the server's work dispatcher
                // initial thread count to 7.
                sender.DebugCommand("workdispatcher;setminthread;7");
                return 0;
            }, fixture.ServerPort);
            // Polling allows for the command to take effect on the server some time after
            // DebugCommand returns.
            Isolated.Eventually(() => fixture.Server.Run(() => WorkDispatcher.InitialThreads) == 7);
            Assert.Equal(7f, fixture.Server.Run(() => WorkDispatcher.InitialThreads));
        }
    }

    public class OneSocketTopologyTests
    {
        [Fact]
        public void ATwoWayClientIsCalledBackOnItsOwnSocket()
        {
            int remotingPort = Isolated.FreePort();
            using (var server = new Isolated("server"))
            using (var client = new Isolated("client"))
            {
                // The server domain gets fresh ports so it cannot collide with the class fixture.
                server.Run(Node.StartStandIn, Isolated.StandInSettings(remotingPort, Isolated.FreePort(), Isolated.FreePort()));
                client.Run(Node.StartClient, Tuple.Create(remotingPort, false));
                // A client started with listen = false exposes no listener end point, yet the
                // callback below still has to reach it.
                Assert.Null(client.Run(() => OneSocketListener.EndPoint));
                Assert.Equal("ReadyForHelp/ReadyForHelp", client.Run(Node.SupervisorReadyThroughCallback));
                client.Run(Node.Stop);
                server.Run(Node.Stop);
            }
        }

        /// <summary>A two-way client whose destinations for the server manager are the given end points.</summary>
        public static int StartGroupClient(int[] ports)
        {
            HostingHelper.SetSystemContext();
            // Each port becomes a loopback end point, in the given order.
            var endPoints = Array.ConvertAll(ports, p => new IPEndPoint(IPAddress.Loopback, p));
            // There is no LocationStorage here; the destinations for QuareVexSM come only from
            // this dictionary.
            OneSocket.OneSocket.ConfigureTwoWaySocket(IPVersion.IPv4, null, null, AsyncHelper.FireAndForget,
                new Dictionary<EntityType, IPEndPoint[]> { { EntityType.QuareVexSM, endPoints } });
            return 0;
        }

        [Fact]
        public void AServerGroupTakesBroadcastsAndFailsOverToTheLiveServer()
        {
            int firstPort = Isolated.FreePort(), secondPort = Isolated.FreePort();
            using (var first = new Isolated("first"))
            using (var second = new Isolated("second"))
            using (var client = new Isolated("client"))
            {
                first.Run(Node.StartStandIn, Isolated.StandInSettings(Isolated.FreePort(), firstPort, Isolated.FreePort()));
                second.Run(Node.StartStandIn, Isolated.StandInSettings(Isolated.FreePort(), secondPort, Isolated.FreePort()));
                client.Run(StartGroupClient, new[] { firstPort, secondPort });

                client.Run(() =>
                {
                    // A broadcast with no callback asks every QuareVexSM destination to run
                    // AddData(5, "key", "both").
                    OneSocketSender.Connect(EntityType.QuareVexSM).AsyncBroadcastRequest(null, null, typeof(Stateless.IDataBagStateless).AssemblyQualifiedName, "AddData", 5, "key", "both");
                    return 0;
                });
                // Both servers are polled until each has stored the value.
                Isolated.Eventually(() => first.Run(() => Node.StandIn.Handler.GetData(5, "key")) != null && second.Run(() => Node.StandIn.Handler.GetData(5, "key")) != null);
                Assert.Equal("both", first.Run(() => (string)Node.StandIn.Handler.GetData(5, "key")));
                Assert.Equal("both", second.Run(() => (string)Node.StandIn.Handler.GetData(5, "key")));

                // After the first server stops, five proxy calls in a row must all be answered,
                // which only the second server can do.
                first.Run(Node.Stop);
                for (int i = 0; i < 5; i++)
                {
                    Assert.Equal("Sales", client.Run(() => new ServiceDataProxy(12, (int)EntityType.QuareVexSM).ServiceName));
                }
                client.Run(Node.Stop);
                second.Run(Node.Stop);
            }
        }

        public static int ProvideStatisticsInProcess()
        {
            // Registering the in-process statistics object lets requests for QuareVexStatistics be
            // answered locally.
            GeneralLocalObjects.StatisticsService = new StatelessHandler(new Settings());
            StartGroupClientFor(EntityType.QuareVexStatistics);
            var provider = new Statistics.DataProvider.SkillStatisticalDataProvider { DataProviderIds = new List<int> { 3, 4, 5 } };
            provider.SetSDPVariable(Statistics.DataProvider.SDPVariable.Name, true);
            var table = new StatisticsServiceProxy().RunStatisticalDataProvider(provider);
            // One row is expected per provider ID, so IDs 3, 4 and 5 give 3.
            return table.DataTableRows.Count;
        }

        public static string ShortcutAnswersAMissingMethod()
        {
            // A request for a method StatelessHandler lacks; the outcome the callback reports is
            // expected to be "MissingMethodException".
            return Isolated.CallbackOutcome(callback => OneSocketSender.Connect(EntityType.QuareVexStatistics).AsyncRequest(callback,
                null, typeof(StatelessHandler).AssemblyQualifiedName, "Missing"));
        }

        private static void StartGroupClientFor(EntityType entity)
        {
            HostingHelper.SetSystemContext();
            // a destination no server listens on: only the in-process object can answer
            OneSocket.OneSocket.ConfigureTwoWaySocket(IPVersion.IPv4, null, null, AsyncHelper.FireAndForget,
                new Dictionary<EntityType, IPEndPoint[]> { { entity, new[] { new IPEndPoint(IPAddress.Loopback, Isolated.FreePort()) } } });
        }

        [Fact]
        public void ALocalObjectAnswersWithoutTheNetwork()
        {
            using (var client = new Isolated("client"))
            {
                Assert.Equal(3, client.Run(ProvideStatisticsInProcess));
                Assert.Equal("MissingMethodException", client.Run(ShortcutAnswersAMissingMethod));
                client.Run(Node.Stop);
            }
        }

        public static string RunWorkDispatcher()
        {
            // The dispatcher is initialized in its own domain so this fact does not disturb other
            // domains.
            WorkDispatcher.InitWorkDispatcher(4, 2, 8, 500, 2);
            int done = 0;
            // Each of the 20 work items signals once, so the wait ends only when all have run.
            using (var all = new CountdownEvent(20))
            {
                for (int i = 0; i < 20; i++)
                {
                    WorkDispatcher.FireAndForget(new Action(() => { Interlocked.Increment(ref done); all.Signal(); }));
                }
                // The wait is bounded at 10 seconds; if items are lost, done stays below 20.
                all.Wait(TimeSpan.FromSeconds(10));
            }
            Thread.Sleep(100);
            byte health = WorkDispatcher.CalculateHealth();
            WorkDispatcher.TerminateWorkDispatcher();
            // The expected "20 100 False" means all items ran, health reads 100, and the
            // dispatcher reports not initialized after Terminate.
            return done + " " + health + " " + WorkDispatcher.IsInited();
        }

        [Fact]
        public void WorkDispatcherRunsQueuedWorkAndReportsItsHealth()
        {
            using (var domain = new Isolated("pool"))
            {
                Assert.Equal("20 100 False", domain.Run(RunWorkDispatcher));
            }
        }
    }
}
