/*
 * Sets up .NET Remoting for a process: it loads a configuration file, registers HTTP and TCP
 * channels that use binary formatters, and hands out client proxies for well-known types.
 * GetObject looks types up in a static cache built from the client entries registered with
 * RemotingConfiguration. Configure or ClientRegister must therefore run before the first GetObject
 * call. GetURLForObject turns a proxy back into a URL, and DisconnectAllChannels unregisters the
 * channels registered when it runs.
 */
namespace Dortarix.Tools.Remoting
{
    using System;
    using System.Collections;
    using System.Runtime.Remoting;
    using System.Runtime.Remoting.Activation;
    using System.Runtime.Remoting.Channels;
    using System.Runtime.Remoting.Channels.Http;
    using System.Runtime.Remoting.Channels.Tcp;
    using System.Runtime.Remoting.Lifetime;
    using System.Runtime.Remoting.Services;
    using System.Runtime.Serialization.Formatters;

    using Dortarix.Tools.Trace;

    public class RemotingHelper
    {
        /// <summary>
        /// Guards only the one-time build of the type cache; lookups after that read the dictionary
        /// without taking the lock.
        /// </summary>
        private static readonly object mutex = new object();

        /// <summary>
        /// Maps each configured client Type to its WellKnownClientTypeEntry. It is null until the
        /// first GetObject call and is never reset, so client types registered later are not found
        /// here.
        /// </summary>
        private static IDictionary _wellKnownTypes;

        public static void Configure(string configPath)
        {
            // Registers the channels and client types listed in the file; those client entries are
            // what the GetObject cache is built from.
            RemotingConfiguration.Configure(configPath, false);
        }

        public static object GetObject(Type type)
        {
            lock (mutex)
            {
                if (_wellKnownTypes == null)
                {
                    InitTypeCache();
                }
            }

            if (_wellKnownTypes != null)
            {
                WellKnownClientTypeEntry entry = 
                    (WellKnownClientTypeEntry)_wellKnownTypes[type];

                // A type with no configured entry throws. The message carries the cache size, so a
                // count of 0 means no client types were registered before the cache was built.
                if (entry == null)
                {
                    int tmp = _wellKnownTypes.Count;
                    string sMsg = 
                        string.Format("Type '{0}' not found!, WellKnownListCount:{1}", type.Name, tmp);
                    throw new RemotingException(sMsg);
                }

                // Activator.GetObject only builds a proxy for the URL; the server is not contacted
                // until a member of the proxy is called.
                return Activator.GetObject(entry.ObjectType, entry.ObjectUrl);
            }

            return null;
        }

        private static void InitTypeCache()
        {
            Hashtable tempWellKnownTypes = new Hashtable();
            WellKnownClientTypeEntry[] registeredTypes =
                RemotingConfiguration.GetRegisteredWellKnownClientTypes();

            foreach (WellKnownClientTypeEntry entry in registeredTypes)
            {
                // ObjectType is null when a type named in configuration could not be loaded, so
                // one misspelled type fails the whole build. The field stays null and the next
                // GetObject tries again.
                if (entry.ObjectType == null)
                {
                    throw new RemotingException("A configured type could not be found. Please check spelling in your configuration file.");
                }
                // Hashtable.Add throws ArgumentException if two entries share the same type.
                tempWellKnownTypes.Add(entry.ObjectType, entry);
            }

            // The local table is filled first so the static field only ever holds a complete map.
            _wellKnownTypes = tempWellKnownTypes;
        }

        /// <summary>
        /// Channel names must be unique in a process, so calling this a second time makes
        /// RegisterChannel throw.
        /// </summary>
        public static void ChannelRegister()
        {
            HTTPChannelRegister();
            TCPChannelRegister();
        }

        public static void HTTPChannelRegister()
        {
            BinaryServerFormatterSinkProvider provider = new BinaryServerFormatterSinkProvider();
            // The Full filter level lets the server-side binary formatter deserialize the full set
            // of types rather than the Low default.
            provider.TypeFilterLevel = TypeFilterLevel.Full;

            BinaryClientFormatterSinkProvider clientProvider 
                = new BinaryClientFormatterSinkProvider();

            IDictionary serverProps = new Hashtable();
            // Port 0 asks the system to pick a free port for the server side of the channel.
            serverProps["port"] = 0;

            HttpChannel channel
                = new HttpChannel(serverProps, clientProvider, provider);
            ChannelServices.RegisterChannel(channel, false);
        }

        public static void TCPChannelRegister()
        {
            TCPChannelRegister(null, 0, "tcp");
        }

        public static TcpChannel TCPChannelRegister(string bindTo, int port, string portName)
        {
            BinaryServerFormatterSinkProvider provider = new BinaryServerFormatterSinkProvider();
            provider.TypeFilterLevel = TypeFilterLevel.Full;

            BinaryClientFormatterSinkProvider clientProvider
                = new BinaryClientFormatterSinkProvider();

            IDictionary serverProps = new Hashtable();
            serverProps["port"] = port;
            serverProps["name"] = portName;
            // bindTo is only set when given, so null or empty leaves the channel listening on all
            // local addresses.
            if (!string.IsNullOrEmpty(bindTo))
            {
                serverProps["bindTo"] = bindTo;
            }

            TcpChannel tcpChannel
                = new TcpChannel(serverProps, clientProvider, provider);
            ChannelServices.RegisterChannel(tcpChannel, false);

            // Returned so the caller can later unregister or inspect this particular channel.
            return tcpChannel;
        }

        public static void ClientRegister(Type type, string url)
        {
            // The entry only reaches GetObject if it is registered before the first GetObject call
            // builds the cache.
            RemotingConfiguration.RegisterWellKnownClientType(type, url);
        }

        public static string GetURLForObject(MarshalByRefObject obj)
        {
            try
            {
                // The URL is built from the first ChannelDataStore's first channel URI followed by
                // the ObjRef's object URI. If no data store is found, the loop ends and an empty
                // string is returned.
                ObjRef reference = RemotingServices.GetObjRefForProxy(obj);

                if (reference != null)
                {
                    TraceClientBase.WriteToEventViewer("GetURLForObject.GetObjRefForProxy:" + reference.URI);

                    foreach (var channel in reference.ChannelInfo.ChannelData)
                    {
                        ChannelDataStore ds = channel as ChannelDataStore;
                        if (ds != null)
                            return ds.ChannelUris[0] + reference.URI;
                        else
                            TraceClientBase.WriteToEventViewer("GetURLForObject.GetObjRefForProxy channel ds null");
                    }
                }
                else
                {
                    // Without an ObjRef, only the object URI is returned, with no channel part.
                    string sUri = RemotingServices.GetObjectUri(obj);
                    TraceClientBase.WriteToEventViewer("GetURLForObject.GetObjectUri:" + sUri);
                    return sUri;
                }
            }
            catch (Exception ex)
            {
                // Any failure is logged and turned into an empty string, the same result as when
                // no channel data store is found.
                TraceClientBase.WriteToEventViewer("GetURLForObject", ex);

                return string.Empty;
            }

            return string.Empty;
        }

        public static void DisconnectAllChannels()
        {
            // This removes every registered channel, including ones added by configuration files
            // or other code, not only those registered by this class.
            IChannel[] channels = ChannelServices.RegisteredChannels;

            foreach (IChannel channel in channels)
            {
                ChannelServices.UnregisterChannel(channel);
            }
        }
    }
}
