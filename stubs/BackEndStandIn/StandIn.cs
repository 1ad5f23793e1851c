// Starts the back-end stand-in: the base service over .NET Remoting and the Stateless handler
// over OneSocket, both on the host and ports of standin.json.
using System;
using System.Collections.Generic;
using System.IO;
using System.Runtime.Remoting;
using System.Runtime.Remoting.Channels;
using System.Runtime.Remoting.Channels.Tcp;
using Dortarix.QuareVex.General.OneSocket;
using Dortarix.QuareVex.General.ThreadPool;
using Dortarix.QuareVex.General.Storage.Location;
using Dortarix.Tools;
using Dortarix.Tools.Remoting;

namespace BackEndStandIn
{
    public class StandIn : MarshalByRefObject
    {
        public const string BaseServiceUri = "BaseService";

        private TcpChannel channel;
        private BaseService baseService;

        public StatelessHandler Handler { get; private set; }

        public BaseService BaseService { get { return baseService; } }

        public void Start(string settingsPath)
        {
            Settings settings = Settings.Load(settingsPath);
            channel = RemotingHelper.TCPChannelRegister(settings.Host, settings.RemotingPort, "standin");
            baseService = new BaseService(settings);
            RemotingServices.Marshal(baseService, BaseServiceUri);

            Handler = new StatelessHandler(settings);
            HostingHelper.SetSystemContext();
            var locationStorage = new LocationStorage(settings.ServedComponents[0], baseService);
            // the servers' own process-wide pool, sized for a stand-in
            WorkDispatcher.InitWorkDispatcher(20, 10, 200, 500, 5);
            OneSocket.Configure((EntityType)settings.ServedComponents[0], locationStorage, WorkDispatcher.FireAndForget);
            var handlers = new Dictionary<EntityType, object>();
            foreach (int id in settings.ServedComponents)
            {
                handlers[(EntityType)id] = Handler;
            }
            handlers[EntityType.NotifierProcess] = new NotifierService();
            OneSocket.RegisterWellknowns(handlers);
        }

        public void Stop()
        {
            OneSocket.Terminate();
            WorkDispatcher.TerminateWorkDispatcher();
            RemotingServices.Disconnect(baseService);
            ChannelServices.UnregisterChannel(channel);
        }

        public override object InitializeLifetimeService()
        {
            return null;
        }

        public static int Main(string[] args)
        {
            string path = args.Length > 0 ? args[0] : Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "standin.json");
            var standIn = new StandIn();
            standIn.Start(path);
            Console.WriteLine("Back-end stand-in running (" + path + "); Enter stops it");
            if (Console.ReadLine() == null)
            {
                // no console (started in the background): run until killed
                System.Threading.Thread.Sleep(System.Threading.Timeout.Infinite);
            }
            standIn.Stop();
            return 0;
        }
    }
}
