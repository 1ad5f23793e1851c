using System;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Reflection;
using System.Runtime.Serialization.Formatters.Binary;
using System.Threading;

namespace Dortarix.QuareVex.General.Tests
{
    /// <summary>
    /// An application domain standing for one process: OneSocket keeps its configuration in
    /// statics, so each server and client of a test runs in a domain of its own. Delegates
    /// handed in must capture nothing; their arguments are passed explicitly.
    /// </summary>
    public sealed class Isolated : IDisposable
    {
        private readonly AppDomain domain;
        private readonly Runner runner;

        // Under mono, test classes creating domains side by side at start have seen CreateDomain
        // fail reaching the default domain (NullReferenceException in ObjRef.ServerType), so
        // domains are created one at a time.
        private static readonly object creating = new object();

        public Isolated(string name)
        {
            lock (creating)
            {
                domain = AppDomain.CreateDomain(name, null, AppDomain.CurrentDomain.SetupInformation);
            }
            runner = (Runner)domain.CreateInstanceAndUnwrap(typeof(Runner).Assembly.FullName, typeof(Runner).FullName);
        }

        public TResult Run<TResult>(Func<TResult> f)
        {
            return (TResult)runner.Invoke(f, new object[0]);
        }

        public TResult Run<TArg, TResult>(Func<TArg, TResult> f, TArg arg)
        {
            return (TResult)runner.Invoke(f, new object[] { arg });
        }

        public void Dispose()
        {
            try
            {
                AppDomain.Unload(domain);
            }
            catch (CannotUnloadAppDomainException)
            {
            }
        }

        /// <summary>
        /// Polls condition every 50 ms for up to 10 s; true once it holds.
        /// </summary>
        public static bool Eventually(Func<bool> condition)
        {
            for (int i = 0; i < 200; i++)
            {
                if (condition())
                {
                    return true;
                }
                Thread.Sleep(50);
            }
            return false;
        }

        /// <summary>
        /// Makes one asynchronous call through send and waits for its OneSocket callback: the type
        /// name of the exception it carries, "answered" without one, or "no answer".
        /// </summary>
        public static string CallbackOutcome(Action<AsyncCallback> send)
        {
            Exception error = null;
            using (var done = new ManualResetEventSlim())
            {
                send(result => { error = ((OneSocket.OneSocketAsyncResult)result).Exception; done.Set(); });
                if (!done.Wait(TimeSpan.FromSeconds(10)))
                    return "no answer";
            }
            return error == null ? "answered" : error.GetType().Name;
        }

        public static byte[] Serialize(object value)
        {
            using (var stream = new MemoryStream())
            {
                new BinaryFormatter().Serialize(stream, value);
                return stream.ToArray();
            }
        }

        public static T Deserialize<T>(byte[] bytes)
        {
            return (T)new BinaryFormatter().Deserialize(new MemoryStream(bytes));
        }

        public static int FreePort()
        {
            var listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            int port = ((IPEndPoint)listener.LocalEndpoint).Port;
            listener.Stop();
            return port;
        }

        /// <summary>
        /// A settings file for the back-end stand-in; the client component 2005 listens on
        /// clientPort.
        /// </summary>
        public static string StandInSettings(int remotingPort, int oneSocketPort, int clientPort)
        {
            string path = Path.Combine(Path.GetTempPath(), "standin-" + Guid.NewGuid().ToString("N") + ".json");
            File.WriteAllText(path, "{ \"remotingPort\": " + remotingPort + ", \"oneSocketPort\": " + oneSocketPort +
                ", \"servedComponents\": [ 1005, 2006, 2009 ], \"clientComponents\": { \"2005\": " + clientPort + " }," +
                " \"connections\": { \"SystemConnection\": \"Data Source=127.0.0.1;Initial Catalog=System\" }," +
                " \"services\": { \"12\": { \"ServiceName\": \"Sales\", \"WrapUpTimeOut\": 30 } }, \"supervisors\": [ 7 ]," +
                " \"instances\": { \"sales\": { \"nat\": true, \"connections\": { \"ProvisioningConnection\": \"Data Source=127.0.0.1;Initial Catalog=Sales\" } } }," +
                " \"traceProfiles\": { \"2005\": { \"level\": \"Info\", \"UseTraceService\": true, \"TraceTime\": 60, \"UseFile\": true, \"WriteInSeparatedThread\": false," +
                " \"FilePath\": \"" + Path.Combine(Path.GetTempPath(), "trace-" + Guid.NewGuid().ToString("N")) + "\", \"MaxFilesSizeMBytes\": 1, \"MaxDaysToKeep\": 30 } } }");
            return path;
        }
    }

    public class Runner : MarshalByRefObject
    {
        public object Invoke(Delegate f, object[] args)
        {
            try
            {
                return f.DynamicInvoke(args);
            }
            catch (TargetInvocationException e)
            {
                throw e.InnerException;
            }
        }

        public override object InitializeLifetimeService()
        {
            return null;
        }
    }
}
