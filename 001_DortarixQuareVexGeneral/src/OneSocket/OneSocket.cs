using System;
using System.Diagnostics;
using System.Net.Sockets;
using System.Text;
using Dortarix.Tools;
using Dortarix.Tools.ExtensionMethods;
using System.Collections.Generic;
using Dortarix.QuareVex.General.Storage.Location;
using System.Net;
using System.Configuration;
using Dortarix.Tools.Remoting;
using Trace = Dortarix.Tools.Trace;

namespace Dortarix.QuareVex.General.OneSocket
{
    /// <summary>
    /// Static class containing base information regarding OneSocket communication protocol.
    /// </summary>
    public static class OneSocket
    {
        /// <summary>
        /// Limits the data size of a message.
        /// Used to prevent denial of service attack (which is trying to force the system to create a huge array of bytes).
        /// Also prevents the system from deadlocking itself, by processing a message that will expire when acknowledged by sender.
        /// 
        /// Since the messages are first compressed before to be sent, there should be a safe margin on the sender side.
        /// On reception, the uncompression part is checked.
        /// Defaults to 100MB.        
        /// </summary>
        public const int MaxMessageSize = 100 * 1024 * 1024;

        /// <summary>
        /// Force some local variables to initialized to mimick the ServiceContext of what is the value on the ServiceContext machine
        /// </summary>
        public static String ForceInstanceContext = null;

        /// <summary>
        /// Delegate used to return the system health
        /// </summary>
        /// <returns></returns>
        public static HealthDelegate HealthFunc = null;

        /// <summary>
        /// Preferred IP version used
        /// </summary>
        public static IPVersion PreferredVersion = IPVersion.None;
        /// <summary>
        /// Reserved ports that should never be taken by OneSocket even if available
        /// Access to this variable should be synchronized
        /// </summary>
        public static HashSet<int> ReservedPorts = new HashSet<int>();

        /// <summary>
        /// Protocol name. Eg: "OneDortarix/2.0" will be converted to a byte array.
        /// </summary>
        private static String ProtocolNameStr;
        /// <summary>
        /// Byte array equivalent of ProtocolName
        /// </summary>
        public static byte[] ProtocolName;
        /// <summary>
        /// Size of the ProtocolName
        /// </summary>
        public static int ProtocolNameLength;

        /// <summary>
        /// Default timeout of 30s
        /// </summary>
        public const int DefaultTimeout = 30000;

        /// <summary>
        /// Indicate if sender path was properly configured
        /// </summary>
        public static bool SenderConfigured = false;
        /// <summary>
        /// Indicate if listener path was properly configured
        /// </summary>    
        public static bool ListenerConfigured = false;

        /// <summary>
        /// Connection identifier. If this is null, connection identifier is not used (default behavior,
        /// used between components).
        /// </summary>
        /// <remarks> 
        /// Important: A Connection identifier must be configured when configuring OneSocket (ConfigureOneSocket or ConfigureTwoWaySocket)
        /// </remarks>
        public static string ConnectionIdentifier = null;

        /// <summary>
        /// Handler for writeall events (pass null to use the default) which just prints to WriteAll
        /// </summary>
        private static WriteAllDelegate writeAll = WriteAllDefault;
        public static WriteAllDelegate WriteAll
        {
            get { return writeAll; }
            set
            {
                //Restore default
                if (value == null)
                {
                    writeAll = WriteAllDefault;
                    return;
                }

                writeAll = value;
                // Each new handler receives one line naming the protocol. ProtocolNameStr is null
                // until the protocol is initialized.
                writeAll(Dortarix.Tools.Trace.Level.Information, "OneSocket ", ProtocolNameStr);
            }
        }

        /// <summary>
        /// Handler used to write log entries
        /// </summary>
        /// <param name="level">Level of the entry</param>
        /// <param name="toWrite">Parts of the entry</param>
        public delegate void WriteAllDelegate(Dortarix.Tools.Trace.Level level, params string[] toWrite);

        /// <summary>
        /// Returns the system health
        /// </summary>
        public delegate byte HealthDelegate();

        /// <summary>
        /// Handler for OneSocket recovering?
        /// </summary>
        /// <param name="entityType">EntityType that the recovering process is connnected to</param>
        public delegate void RecoveringDelegate(EntityType entityType);
        
        /// <summary>
        /// Handler for OneSocket recovered?
        /// </summary>
        /// <param name="entityType">EntityType that the recovering process is connnected to</param>
        public delegate void RecoveredDelegate(EntityType entityType);

        /// <summary>
        /// Handler for recovering events from OneSocket
        /// </summary>
        public static RecoveringDelegate RecoveringHandler = null;

        /// <summary>
        /// Handler for recovered events from OneSocket
        /// </summary>
        public static RecoveredDelegate RecoveredHandler = null;

        /// <summary>
        /// Called when a connection is broken
        /// </summary>
        /// <param name="connectionID">Guid string identifying the connection that was closed</param>
        public delegate void ConnectionClosed(string connectionID);

        /// <summary>
        /// Write to EventViewer value after being read from App.config
        /// </summary>
        private static bool? WriteToEventViewerCached = null;
        /// <summary>
        /// One lock object per cached setting, so reading one setting never waits on the other.
        /// </summary>
        private static object WriteToEventViewerLock = new object();
        /// <summary>
        /// Indicates if OneSocket is configured to write logs to EventViewer or not.
        /// 
        /// App.config <add key="WriteToEventViewer" value="false" /> [Default = false]
        /// </summary>
        public static bool WriteToEventViewer
        {
            get
            {
                lock (WriteToEventViewerLock)
                {
                    // App settings are read once per process. Changing WriteToEventViewer
                    // afterwards has no effect until restart.
                    if (!WriteToEventViewerCached.HasValue)
                    {
                        WriteToEventViewerCached = false;
                        var appSettings = System.Configuration.ConfigurationManager.AppSettings;
                        if (appSettings != null)
                        {
                            bool boolVal = false;
                            string stringVal = appSettings.Get("WriteToEventViewer");
                            if (!string.IsNullOrWhiteSpace(stringVal))
                            {
                                // A value that fails to parse leaves the default false in place.
                                if (bool.TryParse(stringVal, out boolVal))
                                {
                                    WriteToEventViewerCached = boolVal;
                                }
                            }
                        }
                        // WriteAll can reach WriteToEventViewer again through WriteAllDefault. The
                        // cache is filled before this call and the lock is re-entrant, so the
                        // nested read returns the cached value instead of recursing.
                        WriteAll(Dortarix.Tools.Trace.Level.Information, "OneSocket - WriteToEventViewer = ", WriteToEventViewerCached.Value.ToString());
                    }
                    return WriteToEventViewerCached.Value;
                }
            }
        }

        /// <summary>
        /// Network buffer size used when sending messages (not files)
        /// </summary>
        private static int? NetworkBufferSizeCached = null;
        private static object NetworkBufferSizeLock = new object();
        /// <summary>
        /// Indicates what Network Buffer size will be used when sending messages (not files).
        /// This value will not be used for file operations using:
        ///  - System.IO.File.OpenRead(filePath).CopyTo(networkStrean)
        ///  - FileStream->ReadFromFileStreamOpenRead->WriteToNetworkStream
        /// These two methods have their own buffer size default equal to 81920 (Already a very good number)
        /// Setting a lower value below increases transmission and parsing overhead a lot (overall 300% to 500% slower than System.IO)
        /// This makes sense. The higher the buffer, the lower the number of network packets that will be sent, lowering the overhead.
        /// But at the same time loading huge buffers of memory for a small message is not desirable either.
        /// Vendors should really choose a good value. 
        /// Setting a value too high may result in divisions overflow when verifying speed.
        /// Setting a value too low might block a sending connection for a very long time.
        /// Minimum acceptable value is 81920
        /// 
        /// App.config <add key="NetworkBufferSize" value="102400" /> [Default = 102400] (Must be an int)
        /// </summary>
        public static int NetworkBufferSize
        {
            get
            {
                lock (NetworkBufferSizeLock)
                {
                    if (!NetworkBufferSizeCached.HasValue)
                    {
                        // Zero, negative, missing or unparseable values all fall back to 102400.
                        // The 81920 minimum in the summary is not enforced here.
                        NetworkBufferSizeCached = 102400; //Don't change that value unless if you really know what you are doing!
                        var appSettings = System.Configuration.ConfigurationManager.AppSettings;
                        if (appSettings != null)
                        {
                            int intVal = 0;
                            string stringVal = appSettings.Get("NetworkBufferSize");
                            if (!string.IsNullOrWhiteSpace(stringVal))
                            {
                                if (int.TryParse(stringVal, out intVal))
                                {
                                    if (intVal > 0)
                                    {
                                        NetworkBufferSizeCached = intVal;
                                    }
                                }
                            }
                        }

                        WriteAll(Dortarix.Tools.Trace.Level.Information, "OneSocket - NetworkBufferSize = ", NetworkBufferSizeCached.Value.ToString());
                    }

                    return NetworkBufferSizeCached.Value;
                }
            }
        }

        public delegate void FireAndForgetDelegate(Delegate d, params Object[] args);

        public static void ConfigureOrUpdateTwoWaySocket(IPVersion version, Object handler, ILocationStorage locationStorage, FireAndForgetDelegate fireAndForget, Dictionary<EntityType, IPEndPoint[]> destinations)
        {
            // If only one side is configured, the full two-way setup runs again. Its early return
            // needs both flags set.
            if (!SenderConfigured || !ListenerConfigured)
            {
                ConfigureTwoWaySocket(version, handler, locationStorage, fireAndForget, destinations);
            }
            else
            {
                UpdateDestinations(destinations);
            }
        }

        public static void ConfigureOrUpdateTwoWaySocket(IPVersion version, ILocationStorage locationStorage)
        {
            if (!SenderConfigured || !ListenerConfigured)
            {
                ConfigureTwoWaySocket(version, locationStorage);
            }
            else
            {
                UpdateDestinations(version, locationStorage);
            }
        }

        /// <summary>
        /// Configures a two way socket connection that will be both a connection listener and a connection starter
        /// (will be able to send and receive messages from same communication channel)
        /// Dedicated threads will not be used for OneSocketSender
        /// </summary>
        /// <param name="version">Preferred version to use with OneSocket</param>
        /// <param name="handler">Connection handler to forward events to where the communication happens</param>
        /// <param name="locationStorage">Location storage used to find the ips of the system</param>
        /// <param name="destinations">Automatically maintained collection of destinations for the sender</param>
        public static string ConfigureTwoWaySocket(IPVersion version, Object handler, ILocationStorage locationStorage, FireAndForgetDelegate fireAndForget, Dictionary<EntityType, IPEndPoint[]> destinations)
        {
            // A second call returns the existing identifier and ignores every argument, including
            // a different handler or destinations.
            if (SenderConfigured && ListenerConfigured)
            {
                return ConnectionIdentifier;
            }

            if (version == IPVersion.None)
            {
                throw new OneSocketException(OneSocketExceptionType.UnspecifiedIPVersion);
            }

            // An identifier set before configuration is kept. Terminate resets it to null so the
            // next configuration gets a fresh Guid.
            if (ConnectionIdentifier == null)
            {
                ConnectionIdentifier = Guid.NewGuid().ToString();
            }

            // Both flags are set before the senders are initialized, so an exception later in this
            // method still leaves OneSocket marked as configured.
            SenderConfigured = ListenerConfigured = true;
            PreferredVersion = version;
            OneSocketSender.FireAndForget = fireAndForget;

            foreach (KeyValuePair<EntityType, IPEndPoint[]> destination in destinations)
            {
                // Entries with a null or empty array, or a null first end point, are skipped. The
                // first end point alone sets the IP version for the whole group.
                if (destination.Value != null && destination.Value.Length > 0 && destination.Value[0] != null)
                {
                    OneSocketSender.Init(destination.Value[0].AddressFamily.ToIPVersion(), true, destination.Key, destination.Value, fireAndForget, ConnectionIdentifier); //Initializing sender for all possible destinations
                }
            }

            OneSocketListener.RegisterConnectionHandler(handler);
            // This overwrites any DedicatedThread value set earlier. The overload that takes
            // dedicatedThread sets it again after this call.
            OneSocketSender.DedicatedThread = false;
            InitializeCommunicationProtocol(locationStorage);
            return ConnectionIdentifier;
        }

        public static string ConfigureTwoWaySocket(IPVersion version, ILocationStorage locationStorage)
        {
            return ConfigureTwoWaySocket(version, null, locationStorage, AsyncHelper.FireAndForget);
        }

        public static string ConfigureTwoWaySocket(IPVersion version, Object handler, ILocationStorage locationStorage, FireAndForgetDelegate fireAndForget)
        {
            // Only a single version is accepted here, because the lookup below asks for end points
            // of exactly one family.
            if (version != IPVersion.IPv4 && version != IPVersion.IPv6)
            {
                throw new OneSocketException(OneSocketExceptionType.InvalidIPVersion);
            }

            Dictionary<EntityType, IPEndPoint[]> destinations = new Dictionary<EntityType, IPEndPoint[]>();
            // Every EntityType value is queried. Types with no usable end point are left out and
            // get no sender.
            foreach (EntityType entityType in ((EntityType[])Enum.GetValues(typeof(EntityType))))
            {
                IPEndPoint[] eps = locationStorage.GetComponentIPEndPoint((int)entityType, version);
                if (eps != null && eps.Length > 0 && eps[0] != null)
                {
                    destinations.Add(entityType, eps);
                }
            }

            return ConfigureTwoWaySocket(version, handler, locationStorage, fireAndForget, destinations);
        }

        public static string ConfigureTwoWaySocket(IPVersion version, Object handler, ILocationStorage locationStorage, FireAndForgetDelegate fireAndForget, Dictionary<EntityType, IPEndPoint[]> destinations, bool dedicatedThread, params EntityType[] forceConnectionWith)
        {
            // When OneSocket is already configured, this call does nothing, but the thread setting
            // and forced connections below still apply.
            ConfigureTwoWaySocket(version, handler, locationStorage, fireAndForget, destinations);
            OneSocketSender.DedicatedThread = dedicatedThread;
            foreach (EntityType entityType in forceConnectionWith)
            {
                // Ping opens the connection now, so a peer that cannot be reached shows up at
                // configuration time rather than on the first message.
                IOneSocketServerSender sender = OneSocketSender.Connect(entityType);
                sender.Ping();
            }
            return ConnectionIdentifier;
        }

        public static void UpdateDestinations(IPVersion version, ILocationStorage locationStorage)
        {
            UpdateDestinations(version, locationStorage, true);
        }

        public static void UpdateDestinations(IPVersion version, ILocationStorage locationStorage, bool twoWaySocket)
        {
            Dictionary<EntityType, IPEndPoint[]> destinations = new Dictionary<EntityType, IPEndPoint[]>();
            foreach (EntityType entityType in ((EntityType[])Enum.GetValues(typeof(EntityType))))
            {
                IPEndPoint[] eps = locationStorage.GetComponentIPEndPoint((int)entityType, version);
                if (eps != null && eps.Length > 0 && eps[0] != null)
                {
                    destinations.Add(entityType, eps);
                }
            }
            UpdateDestinations(destinations, twoWaySocket);
        }

        public static void UpdateDestinations(Dictionary<EntityType, IPEndPoint[]> destinations)
        {
            UpdateDestinations(destinations, true);
        }

        /// <summary>
        /// Allows to update destinations on the fly. Old connections are automatically closed if they are not idle
        /// </summary>
        /// <param name="destinations">Updated end points to use</param>
        /// <param name="twoWaySocket">Indicates if it is a two way socket</param>
        public static void UpdateDestinations(Dictionary<EntityType, IPEndPoint[]> destinations, bool twoWaySocket)
        {
            // Updates need existing senders. Calling this before either side is configured throws.
            if (!SenderConfigured || !ListenerConfigured)
            {
                throw new OneSocketException(OneSocketExceptionType.InvalidUpdateDestinations);
            }

            foreach (var destination in destinations)
            {
                // Every destination takes PreferredVersion, whatever the address family of its own
                // end points. Entity types missing from the dictionary are left unchanged.
                OneSocketSender.UpdateConfiguration(PreferredVersion, twoWaySocket, destination.Key, destination.Value, ConnectionIdentifier);
            }
        }
 

        /// <summary>
        /// Configures OneSocket using the values from the specified location storage.
        /// 
        /// This function internally calls:
        ///		ConfigureSender
        ///     ConfigureListener
        ///     
        /// If initializing all the possible senders is too heavy (new connections to check), OneSocket can be configured only for its needs.
        /// </summary>
        /// <param name="entityType">Entity type using OneSocket</param>
        /// <param name="locationStorage">Location storage object that contains all the locations of all the components</param>
        public static void Configure(EntityType entityType, ILocationStorage locationStorage, FireAndForgetDelegate fireAndForget)
        {
            if (locationStorage == null)
            {
                throw new ArgumentNullException("Location storage is null");
            }

            if (fireAndForget == null)
            {
                throw new ArgumentNullException("FireAndForget is null");
            }

            // This runs before any sender or listener is created, so both see the system context.
            HostingHelper.SetSystemContext();
            PreferredVersion = locationStorage.SystemIPVersion;
            InitializeCommunicationProtocol(locationStorage);
            // Senders are configured for every entity type, and before the listener exists.
            ConfigureSender(locationStorage.AllowedIPVersions, (EntityType[])Enum.GetValues(typeof(EntityType)), locationStorage, fireAndForget); //Listeners won't sense if OneSocketServerSender are initialized too early or not at all
            ConfigureListener(locationStorage.AllowedIPVersions, entityType, locationStorage, fireAndForget);
        }

        /// <summary>
        /// Initialization of the protocol name
        /// </summary>
        /// <param name="locationStorage"></param>
        private static void InitializeCommunicationProtocol(ILocationStorage locationStorage)
        {
            // The protocol name is the enum member name as ASCII, so renaming that member changes
            // the bytes sent on the wire.
            CommunicationProtocol cp = CommunicationProtocol.OneDortarix_2_0;
            ProtocolNameStr = Enum.GetName(cp.GetType(), cp);
            ProtocolName = Encoding.ASCII.GetBytes(ProtocolNameStr.ToCharArray());
            ProtocolNameLength = ProtocolName.Length;
        }

        /// <summary>
        /// Configures the listener side of OneSocket.
        /// </summary>
        /// <param name="version">Preferred IPVersion used by OneSocket. It is advised to set that to IPVersion.All. Mixed configurations will result in the listener receiving twice as much messages. Fine Grided filters are not supported and will be supported never.</param>
        /// <param name="entityType">EntityType using OneSocket.</param>
        /// <param name="locationStorage">The complete parsed configuration file containing IPs, Ports and servers according to EntityTypes.</param>
        private static void ConfigureListener(IPVersion version, EntityType entityType, ILocationStorage locationStorage, FireAndForgetDelegate fireAndForget)
        {
            // Once configured, later calls return here and a different entity or end point is
            // ignored until Terminate.
            if (ListenerConfigured)
            {
                return;
            }
            // The flag is set before the checks below, so a failure on IPv4 or IPv6 still leaves
            // the listener marked as configured.
            ListenerConfigured = true;

            IPEndPoint ipEndPointV4 = null;
            IPEndPoint ipEndPointV6 = null;

            Int32 _entityType = (int)entityType;
            if (version == IPVersion.None)
            {
                throw new OneSocketException(OneSocketExceptionType.UnspecifiedIPVersion);
            }

            if (version.HasFlag(IPVersion.IPv4))
            {
                var urlHTTPv4 = locationStorage.GetComponentPhysicalHostComplete(_entityType, IPVersion.IPv4);

                if (!String.IsNullOrEmpty(urlHTTPv4))
                {
                    try
                    {
                        var uriv4 = new Uri(urlHTTPv4);
                        // IPAddress.Parse needs a literal IP, so a host name in the configured URL
                        // lands in the catch block.
                        ipEndPointV4 = new IPEndPoint(IPAddress.Parse(uriv4.DnsSafeHost), uriv4.Port);
                    }
                    catch (Exception ex)
                    {
                        // The error lists every machine address and every configured host, to show
                        // why the configured address does not match.
                        String errorStr = ex.ToString();
                        errorStr += Environment.NewLine;
                        errorStr += "URL: " + (urlHTTPv4 != null ? urlHTTPv4 : "NULL") + Environment.NewLine;
                        errorStr += IPVersion.IPv4.ToString() + Environment.NewLine;
                        errorStr += "GetAllMachineIPAddr: ";
                        foreach (IPAddress addr in LocationStorage.GetAllMachineIPAddr())
                        {
                            errorStr += addr.ToString() + " ";
                        }
                        errorStr += Environment.NewLine;
                        errorStr += "GetAllHosts: ";
                        foreach (var item in locationStorage.BaseService.GetAllHosts(_entityType)[IPVersion.IPv4])
                        {
                            errorStr += item.Key + " ";
                        }
                        errorStr += Environment.NewLine;

                        throw new OneSocketGenericMessageException(errorStr);
                    }
                }
                else
                {
                    WriteAll(Dortarix.Tools.Trace.Level.Debug, "ConfigureListener: Will not listen on IPv4 because an invalid URI was supplied.");
                }
            }

            if (version.HasFlag(IPVersion.IPv6))
            {
                var urlHTTPv6 = locationStorage.GetComponentPhysicalHostComplete(_entityType, IPVersion.IPv6);
                if (!String.IsNullOrEmpty(urlHTTPv6))
                {
                    try
                    {
                        var uriv6 = new Uri(urlHTTPv6);
                        // DnsSafeHost strips the brackets from an IPv6 literal, so Parse gets the
                        // bare address.
                        ipEndPointV6 = new IPEndPoint(IPAddress.Parse(uriv6.DnsSafeHost), uriv6.Port);
                    }
                    catch (Exception ex)
                    {
                        String errorStr = ex.ToString();
                        errorStr += Environment.NewLine;
                        errorStr += "URL: " + (urlHTTPv6 != null ? urlHTTPv6 : "NULL") + Environment.NewLine;
                        errorStr += IPVersion.IPv6.ToString() + Environment.NewLine;
                        errorStr += "GetAllMachineIPAddr: ";
                        foreach (IPAddress addr in LocationStorage.GetAllMachineIPAddr())
                        {
                            errorStr += addr.ToString() + " ";
                        }
                        errorStr += Environment.NewLine;
                        errorStr += "GetAllHosts: ";
                        foreach (var item in locationStorage.BaseService.GetAllHosts(_entityType)[IPVersion.IPv6])
                        {
                            errorStr += item.Key + " ";
                        }
                        errorStr += Environment.NewLine;

                        throw new OneSocketGenericMessageException(errorStr);
                    }
                }
                else
                {
                    WriteAll(Dortarix.Tools.Trace.Level.Debug, "ConfigureListener: Will not listen on IPv6 because an invalid URI was supplied.");
                }
            }
            // Either end point may be null when its family is not enabled or has no URL.
            OneSocketListener.Init(ipEndPointV4, ipEndPointV6, fireAndForget);
        }

        /// <summary>
        /// Registers well known objects that should be accessible remotely. Registeration is done per domain.
        /// </summary>
        /// <param name="handlers">Handlers to use per component when receiving commands</param>
        public static void RegisterWellknowns(Dictionary<EntityType, object> handlers)
        {
            OneSocketListener.RegisterWellknowns(handlers);
        }

        /// <summary>
        /// Allows a vendor to specify his own connection handler.
        /// Unless if you really know what you are doing, don't change that method.        
        /// </summary>
        /// <param name="handler">Connection handler to register</param>
        public static void RegisterConnectionHandler(Object handler)
        {
            OneSocketListener.RegisterConnectionHandler(handler);
        }

        /// <summary>
        /// Converts a string [Http or not / IP or DnsName / Port] to an IPEndPoint.
        ///     "127.0.0.1:55555" <--> 127.0.0.1:55555
        ///     "MYMACHINE:55555" <--> 192.168.2.1:55555
        /// 
        ///     The address family is only used to determine if InterNetwork or InterNetworkV6
        ///     should be used to resolve the Dns Name.
        /// </summary>
        /// <param name="ip_port">String converible to ip and port.</param>
        /// <param name="addressFamily">Address family (Usually used to determine if InterNetwork or InterNetworkV6 should be used).</param>
        /// <returns>A converted IPEndPoint from the string <see cref="http://msdn.microsoft.com/en-us/library/vstudio/system.net.ipendpoint" /></returns>
        public static IPEndPoint ConvertStringToEndPoint(String ip_port, AddressFamily addressFamily)
        {
            try
            {
                // The placeholder scheme lets Uri split host and port. A string without a port
                // gives -1 and returns null.
                var uri = new Uri("dummy://" + ip_port);

                if (uri.Port == -1)
                {
                    return null;
                }

                // Only the first address of the requested family is used. For example, a host
                // resolving to one IPv4 and one IPv6 address gives just the IPv4 one for
                // InterNetwork.
                foreach (var addr in Dns.GetHostAddresses(uri.DnsSafeHost))
                {
                    if (addr.AddressFamily == addressFamily)
                    {
                        return new IPEndPoint(addr, uri.Port);
                    }
                }

                return null;
            }
            catch
            {
                return null;
            }
        }

        /// <summary>
        /// Configures the sender side of OneSocket.
        /// This function is really slow (many DNS resolutions).
        /// It is executed only once by OneSocket to setup destinations.
        /// If OneSocket has already been configured, that function has no effect at all.
        /// </summary>
        /// <param name="version">IP version</param>
        /// <param name="destinations">Array of EntityTypes we are willing to connect to.</param>
        /// <param name="locationStorage">The complete parsed configuration file containing IPs, Ports and servers according to EntityType.</param>
        private static void ConfigureSender(IPVersion version, EntityType[] destinations, ILocationStorage locationStorage, FireAndForgetDelegate fireAndForget)
        {
            if (SenderConfigured)
            {
                return;
            }

            if (destinations == null)
            {
                throw new ArgumentNullException("Destinations are null");
            }
            // The flag is set only after the null check, so a null array leaves the sender side
            // unconfigured and a later call can retry.
            SenderConfigured = true;

            foreach (EntityType item in destinations)
            {
                var hosts = locationStorage.BaseService.GetAllHosts((int)item);

                if (version.HasFlag(IPVersion.IPv4))
                {
                    List<IPEndPoint> iPEndPoints = new List<IPEndPoint>();
                    foreach (var kv in hosts[IPVersion.IPv4])
                    {
                        IPEndPoint ipe = ConvertStringToEndPoint(kv.Key, AddressFamily.InterNetwork);
                        if (ipe != null)
                        {
                            iPEndPoints.Add(ipe);
                        }
                    }
                    // Init runs even when the list is empty, so an entity with no resolvable host
                    // still gets initialized.
                    OneSocketSender.Init(IPVersion.IPv4, fireAndForget, item, iPEndPoints.ToArray());
                }

                if (version.HasFlag(IPVersion.IPv6))
                {
                    var iPEndPoints = new List<IPEndPoint>();
                    foreach (var kv in hosts[IPVersion.IPv6])
                    {
                        IPEndPoint ipe = ConvertStringToEndPoint(kv.Key, AddressFamily.InterNetworkV6);
                        if (ipe != null)
                        {
                            iPEndPoints.Add(ipe);
                        }
                    }
                    OneSocketSender.Init(IPVersion.IPv6, fireAndForget, item, iPEndPoints.ToArray());
                }
            }
        }

        private static void WriteAllDefault(Dortarix.Tools.Trace.Level level, params string[] toWrite)
        {
            // Unless event logging is enabled, the default handler discards every entry.
            if (WriteToEventViewer)
            {
                EventLogEntryType entry_type;

                switch (level)
                {
                    // None and unknown levels write nothing. Debug is logged at Information level.
                    case Dortarix.Tools.Trace.Level.None:
                        return;
                    case Dortarix.Tools.Trace.Level.Error:
                        entry_type = EventLogEntryType.Error;
                        break;
                    case Dortarix.Tools.Trace.Level.Warning:
                        entry_type = EventLogEntryType.Warning;
                        break;
                    case Dortarix.Tools.Trace.Level.Information:
                    case Dortarix.Tools.Trace.Level.Debug:
                        entry_type = EventLogEntryType.Information;
                        break;
                    default:
                        return;
                }
                EventViewer.WriteEntry("OneSocket", string.Join("", toWrite), entry_type);
            }
        }

        internal static void RegisterRemoteObject(OneSocketRemoteObject oneSocketRemoteObject)
        {
            OneSocketListener.RegisterRemoteObject(oneSocketRemoteObject);
        }

        internal static void UnregisterRemoteObject(OneSocketRemoteObject oneSocketRemoteObject)
        {
            OneSocketListener.UnregisterRemoteObject(oneSocketRemoteObject);
        }

        /// <summary>
        /// Terminates the Listener
        /// </summary>
        public static void Terminate()
        {
            WriteAll(Dortarix.Tools.Trace.Level.Information, "OneSocket - Terminate");
            // The listener stops before the senders, so no incoming message is handled while
            // senders are being torn down.
            OneSocketListener.Terminate();
            OneSocketSender.Terminate();
            ConnectionIdentifier = null;
            // Clearing both flags allows a full reconfiguration afterwards.
            SenderConfigured = ListenerConfigured = false;
        }
    }

}
