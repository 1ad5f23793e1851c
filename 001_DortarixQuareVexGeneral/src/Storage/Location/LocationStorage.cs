/*
 * Finds other components and the database connection strings for the current hosting instance,
 * loading each value lazily from the base service. Per-instance values live in Hashtables keyed by
 * the Instance string, which is read at each access. That string comes from the thread's hosting
 * context, or from hostingDomain for component 1001. Connection strings are passed through
 * AESHelper.DecryptConnectionString before they are stored. The component table feeds
 * GetComponent, and the address helpers read a component's IPv4 or IPv6 URL lists to build
 * endpoints or to pick the URL whose host is one of this machine's addresses. Update and Clear
 * methods replace or null the per-instance table, so the next read loads it again from the base
 * service.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Net;

using Dortarix.Tools;
using Dortarix.Tools.ExtensionMethods;
using Dortarix.Tools.Remoting;
using Dortarix.Tools.Trace;
using Dortarix.QuareVex.General;
using Dortarix.QuareVex.General.Serialization.Proxys;
using System.Runtime.Remoting.Services;
using Dortarix.QuareVex.General.Statistics;

namespace Dortarix.QuareVex.General.Storage.Location
{
    [Serializable]
    public class LocationStorage : ILocationStorage 
    {
        /// <summary>
        /// These system-wide values are cached in plain fields and shared by all instances. None,
        /// or null for the reference types, means "not fetched yet", so a getter keeps asking
        /// BaseService on every read until it gets a different value.
        /// </summary>
        private Dortarix.Tools.IPVersion cacheSystemIPVersion;
        private Dortarix.Tools.IPVersion cacheAllowedIPVersions;
        private Dortarix.Tools.CommunicationProtocol cacheCommunicationProtocol;
        private Dictionary<EntityType, IPEndPoint[]> cacheDestinations;
        private ConfigurationParametersDS cacheSystemConfigurationParameters;
                
        /// <summary>
        /// Selects special cases elsewhere: 1001 changes how Instance is resolved, and 2005 changes
        /// how ScriptEngine builds its proxy.
        /// </summary>
        protected int componentID;
        /// <summary>
        /// Taken from the OneSocket listener when the object is built, and passed to the script
        /// engine proxy for component 2005.
        /// </summary>
        protected IPEndPoint endPoint;
        /// <summary>
        /// Shared by all instances, unlike the Hashtable-backed connections. An empty string means
        /// it has not been loaded yet.
        /// </summary>
        protected string dbOneProxyConnection = "";
        protected string dbSystemConnection = "";
        /// <summary>
        /// Used only by Instance when componentID is 1001. It is set by UpdateSystemLocation, so
        /// before that call the lookup receives an empty string.
        /// </summary>
        protected string hostingDomain = "";

        // instance-level usage     
        protected Hashtable dbProvisioningConnection = new Hashtable();
        /// <summary>
        /// Every table here maps an instance name to its value. It is read and written only through
        /// the helpers below, which lock on SyncRoot.
        /// </summary>
        protected Hashtable dbRuntimeConnection = new Hashtable();
        protected Hashtable dbReportingConnection = new Hashtable();
        protected Hashtable dbLoggingConnection = new Hashtable();
        protected Hashtable dbHistoricalReportingConnection = new Hashtable();
        /// <summary>
        /// Each value is a Hashtable that maps a component ID to its IComponent.
        /// </summary>
        protected Hashtable componentsLocation = new Hashtable();
        protected Hashtable instanceNAT = new Hashtable();
        protected IBaseService baseService;

        /// <summary>
        /// Maps a component ID to its hosts, listed by IP version, as returned by
        /// BaseService.GetAllHosts. Each ID is fetched once and kept for the life of this object.
        /// Access is guarded by locking the dictionary itself.
        /// </summary>
        private Dictionary<int, Dictionary<IPVersion, List<KeyValuePair<string, int>>>> AllHosts = new Dictionary<int, Dictionary<IPVersion, List<KeyValuePair<string, int>>>>();

        /// <summary>
        /// This constructor requires the OneSocket listener's EndPoint to be readable at
        /// construction time.
        /// </summary>
        public LocationStorage( int componentID )
        {
            this.componentID = componentID;            
            componentsLocation = new Hashtable();
            endPoint = OneSocket.OneSocketListener.EndPoint;
        }

        /// <summary>
        /// Passing a service here means BaseService never has to look one up through remoting.
        /// </summary>
        public LocationStorage( int componentID, IBaseService baseService ) : this(componentID)
        {
            this.baseService = baseService;
        }

        /// <summary>
        /// The key is whatever Instance returns at the moment of the call. The same code therefore
        /// writes to a different entry depending on the calling thread's hosting context.
        /// </summary>
        protected void SetInstanceLevelProperty(Hashtable hashtable, object value)
        {
            string instance = Instance;
            lock ( hashtable.SyncRoot ) {
                hashtable[instance] = value;
            }
        }

        /// <summary>
        /// Returns null both when the current instance has no entry and when its entry was set to
        /// null. Callers treat null as "load again".
        /// </summary>
        protected object GetInstanceLevelProperty(Hashtable hashtable)
        {
            string instance = Instance;
            lock(hashtable.SyncRoot) {
                return hashtable[instance];
            }
        }

        /// <summary>
        /// Loads the table for the current instance from BaseService.Components on first use, or
        /// after ClearComponentLocation has stored null. Assigning null through the setter forces a
        /// fresh load on the next read.
        /// </summary>
        protected Hashtable Components {
            get {
                Hashtable tComponents = GetInstanceLevelProperty(componentsLocation) as Hashtable;
                if ( tComponents == null ) {
                    tComponents = BaseService.Components;
                    SetInstanceLevelProperty(componentsLocation, tComponents);
                }
                return tComponents;
            }
            set {
                SetInstanceLevelProperty(componentsLocation,value);
            }
        }

        #region ILocationStorage Members

        /// <summary>
        /// The database connection string value that will be used by the 
        /// component to access to one proxy
        /// DataBase.
        /// </summary>
        public string DBOneProxyConnection {
            get {
                if ( string.IsNullOrEmpty(dbOneProxyConnection) ) {
                    // Loaded from the base service only while the field is null or empty. The
                    // setter decrypts its argument too, so callers always pass the encrypted form.
                    dbOneProxyConnection = AESHelper.DecryptConnectionString(BaseService.OneProxyConnection);
                }
                return dbOneProxyConnection;
            }
            set {
                dbOneProxyConnection = AESHelper.DecryptConnectionString(value);
            }
        }

        /// <summary>
        /// The database connection string value that will be used by the 
        /// component to access to the QuareVex System
        /// DataBase.
        /// </summary>
        public string DBSystemConnection {
            get {
                if ( string.IsNullOrEmpty(dbSystemConnection) ) {
                    dbSystemConnection = AESHelper.DecryptConnectionString(BaseService.SystemConnection);
                }
                return dbSystemConnection;
            }
            set {
                dbSystemConnection = AESHelper.DecryptConnectionString(value);
            }
        }        

        /// <summary>
        /// Run-Time database connection for the current instance
        /// </summary>
        public virtual string DBRuntimeConnection {
            get {
                string tDBRuntimeConnection = GetInstanceLevelProperty(dbRuntimeConnection) as string;
                if ( tDBRuntimeConnection == null ) { 
                    // A thread in the "#system#" context gets the system runtime connection, and
                    // every other instance gets the ordinary runtime connection. Either value is
                    // cached under the current Instance key.
                    tDBRuntimeConnection = AESHelper.DecryptConnectionString(HostingHelper.GetInstanceFromContext() == "#system#" ? BaseService.RuntimeSystemConnection : BaseService.RuntimeConnection);
                    SetInstanceLevelProperty(dbRuntimeConnection, tDBRuntimeConnection);
                }
                return tDBRuntimeConnection;
            }
            set {
                SetInstanceLevelProperty(dbRuntimeConnection, AESHelper.DecryptConnectionString(value));
            }
        }

        /// <summary>
        /// Get current instance
        /// </summary>
        public string Instance {
            get {                
                // Component 1001 resolves its instance from the stored hostingDomain instead of
                // the thread context. For that component, every per-instance table is keyed by the
                // domain's instance.
                if ( componentID == 1001 ) {
                    return HostingHelper.GetInstance(hostingDomain);
                }
                else {
                    return HostingHelper.GetInstanceFromContext();
                }
            }
        }

        /// <summary>
        /// The database connection string value that will be used by the 
        /// component to access to the QuareVex Provisioning
        /// DataBase.
        /// </summary>
        public virtual string DBProvisioningConnection {
            get {
                // The cache test is against null, so a decrypted empty string is stored and kept.
                // The setter decrypts as well, for the current instance only.
                string tDBProvisioningConnection = GetInstanceLevelProperty(dbProvisioningConnection) as string;
                if ( tDBProvisioningConnection == null ) {
                    tDBProvisioningConnection = AESHelper.DecryptConnectionString(BaseService.ProvisioningConnection);
                    SetInstanceLevelProperty(dbProvisioningConnection, tDBProvisioningConnection);
                }
                return tDBProvisioningConnection;
            }
            set {
                SetInstanceLevelProperty(dbProvisioningConnection, AESHelper.DecryptConnectionString(value));
            }
        }

        /// <summary>
        /// The database connection string value that will be used by the 
        /// component to access to the QuareVex Logging
        /// DataBase.
        /// </summary>
        public string DBLoggingConnection {
            get {
                string tDBLoggingConnection = GetInstanceLevelProperty(dbLoggingConnection) as string;
                if ( tDBLoggingConnection == null ) {
                    tDBLoggingConnection = AESHelper.DecryptConnectionString(BaseService.LoggingConnection);
                    SetInstanceLevelProperty(dbLoggingConnection, tDBLoggingConnection);
                }
                return tDBLoggingConnection;
            }
            set {
                SetInstanceLevelProperty(dbLoggingConnection, AESHelper.DecryptConnectionString(value));
            }
        }

        /// <summary>
        /// The database connection string value that will be used by the 
        /// component to access to the QuareVex Reporting
        /// DataBase.
        /// </summary>
        public string DBReportingConnection {
            get {                
                string tDBReportingConnection = GetInstanceLevelProperty(dbReportingConnection) as string;
                if ( tDBReportingConnection == null ) {
                    // Same lazy, per-instance pattern as the other connection properties, loaded
                    // from the base service's reporting connection.
                    tDBReportingConnection = AESHelper.DecryptConnectionString(BaseService.ReportingConnection);
                    SetInstanceLevelProperty(dbReportingConnection, tDBReportingConnection);
                }
                return tDBReportingConnection;
            }
            set {
                SetInstanceLevelProperty(dbReportingConnection, AESHelper.DecryptConnectionString(value));
            }
        }
        
        
        /// <summary>
        /// The database connection string value that will be used by the 
        /// component to access to the QuareVex Historical Reporting
        /// DataBase.
        /// </summary>
        public string DBHistoricalReportingConnection {
            get {
                string tDBHistoricalReportingConnection = GetInstanceLevelProperty(dbHistoricalReportingConnection) as string;
                if ( tDBHistoricalReportingConnection == null ) {
                    tDBHistoricalReportingConnection = AESHelper.DecryptConnectionString(BaseService.HistoricalReportingConnection);
                    SetInstanceLevelProperty(dbHistoricalReportingConnection, tDBHistoricalReportingConnection);
                }
                return tDBHistoricalReportingConnection;
            }
            set {
                SetInstanceLevelProperty(dbHistoricalReportingConnection, AESHelper.DecryptConnectionString(value));
            }
        }

        /// <summary>
        /// Base Service access
        /// </summary>
        public IBaseService BaseService {
            get {
                if ( baseService != null ) {
                    return baseService;
                }
                // Looked up through RemotingHelper on the first read when no service was passed to
                // the constructor, then kept for later reads.
                return baseService = (IBaseService)RemotingHelper.GetObject(typeof(IBaseService));
            }
        }

        /// <summary>
        /// Notifier Service access
        /// </summary>
        public INotifierService NotifierService {
            get {
                // A new proxy bound to component 1005 is created on every read.
                return new NotifierServiceProxy(1005);
            }
        }
        
        /// <summary>
        /// Notifier Service access using INTERNAL EndPoint
        /// </summary>
        public INotifierService NotifierServiceInternal {
            get {
                // Returns a proxy only if component 1007 appears in the current instance's table.
                // GetComponent can throw SystemDownException when no table is available.
                IComponent notifierComponent = GetComponent(1007);
                if ( notifierComponent != null ) {
                    return new NotifierServiceProxy(1007);
                }
                else {
                    return null;
                }               
            }
        }

        public IDictionary<EntityType, INotifierService> NotifierServiceList {
            get {
                // The NotifierProcess entry is always present. The internal notifier is added
                // under NotifierProcessInternal only when component 1007 is registered.
                IDictionary<EntityType, INotifierService> dic = new Dictionary<EntityType, INotifierService> { { EntityType.NotifierProcess, NotifierService } };
                INotifierService srvc = NotifierServiceInternal;
                if ( srvc != null ) {
                    dic.Add(EntityType.NotifierProcessInternal, srvc);
                }

                return dic;
            }
        }

        /// <summary>
        /// Server Manager access
        /// </summary>
        public virtual IServerManager ServerManager {
            get {
                // An in-process server manager is preferred; otherwise calls go through a new
                // remote proxy.
                if ( GeneralLocalObjects.ServerManager != null ) {
                    return GeneralLocalObjects.ServerManager;
                }

                return new ServerManagerProxy();
            }
        }

        /// <summary>
        /// StatisticsService access
        /// </summary>
        public virtual IStatisticsService StatisticsService {
            get {
                // Same local-first choice as ServerManager: the in-process statistics service if
                // set, else a new proxy.
                if ( GeneralLocalObjects.StatisticsService != null ) {
                    return GeneralLocalObjects.StatisticsService;
                }

                return new StatisticsServiceProxy();
            }
        }

        /// <summary>
        /// Scrip Engine Service access
        /// </summary>
        public IScriptEngine ScriptEngine {
            get {
                if ( componentID == 2005 ) {
                    // Force router with endPoint, if the call is inter node
                    return new ScriptEngineProxy(endPoint);  
                }
                else {
                    // Force router with Location/EndPoint optimization
                    return new ScriptEngineProxy();  
                }
            }
        }

        /// <summary>
        /// TimerService access
        /// </summary>
        public ITimerService TimerService {
            get {
                return new TimerServiceProxy();
            }
        }

        /// <summary>
        /// Router Service access
        /// </summary>
        /// <remarks>
        /// The Router can be setup in agent process in some instances.
        /// Call local objects when communication is in same process
        /// </remarks>
        public IRouterService RouterService {
            get {
                if ( GeneralLocalObjects.RouterService != null ) {
                    return GeneralLocalObjects.RouterService;
                }

                return new RouterServiceProxy();
            }
        }

        /// <summary>
        /// SocialConnector access
        /// </summary>
        public ISocialControl SocialConnector {
            get {
                // A new proxy is built on every read.
                return new MessageControlProxy();
            }
        }
        #endregion

        #region ICommunicationElementLocation Members
        
        /// <summary>
        /// Get  the <see cref="IComponent"/> object of the specified component.
        /// </summary>
        /// <param name="inComponentID">The component id to locate</param>
        public IComponent GetComponent(int inComponentID)
        {
            // Throws only when both the cached table and the table reloaded from BaseService are
            // null.
            if ( Components == null ) {
                throw new SystemDownException();
            }
            // Returns null for an unknown ID.
            return (IComponent)Components[inComponentID];
        }

        /// <summary>
        /// Get ipEndpoints for a component
        /// </summary>
        /// <param name="componentID">The component id to locate</param>
        /// <returns></returns>
        public IPEndPoint[] GetComponentIPEndPoint(int componentID, IPVersion version)
        {
            // An unknown ID gives a null component, which the static overload turns into a null
            // result.
            return GetComponentIPEndPoint(GetComponent(componentID), version);
        }

        /// <summary>
        /// Get ipEndpoints for a component
        /// </summary>
        /// <param name="component"></param>
        /// <returns></returns>
        public static IPEndPoint[] GetComponentIPEndPoint(IComponent component, IPVersion version)
        {
            // Returns null for a null component, for a version equal to neither IPv4 nor IPv6
            // (including None), and for an empty URL list. Each URL goes through StringToEndPoint,
            // so an entry that cannot be parsed becomes a null element of the array, not a dropped
            // one. Any exception is written to the event log and null is returned; the component
            // is non-null there, because the null case returns before any code that can throw.
            string[] urlList = null;
            try {
                if ( component == null ) {
                    return null;
                }
                if ( version == IPVersion.IPv4 ) {
                    urlList = component.URLv4;
                }
                else if ( version == IPVersion.IPv6 ) {
                    urlList = component.URLv6;
                }

                if ( urlList == null || urlList.Length == 0 ) {
                    return null;
                }
                return Array.ConvertAll<string, IPEndPoint>(urlList, StringToEndPoint);
            }
            catch ( Exception e ) {
                EventViewer.WriteEntry("QuareVex", "ComponentID: " + component.ComponentID + Environment.NewLine + "Ex:" + e.ToString() + Environment.NewLine + e.Message, System.Diagnostics.EventLogEntryType.Error);
                return null;
            }
        }

        public static IPEndPoint StringToEndPoint( string url )
        {
            if ( Uri.TryCreate(url, UriKind.Absolute, out var uri) && IPAddress.TryParse(uri.DnsSafeHost, out var iPAddress) ) {
                return new IPEndPoint(iPAddress, uri.Port);
            }

            return null;
        }

        /// <summary>
        /// Gets the URLs of the specified component.
        /// </summary>
        /// <param name="inComponentID">The component id</param>
        /// <returns><c>null</c> if the component is not registered.</returns>        
        public string[] GetComponentLocation(int inComponentID)
        {
            // Returns the component's URL property as it is, or null when the ID is not in the
            // table.
            IComponent component = GetComponent(inComponentID);
            if ( component != null ) {
                return component.URL;
            }
            return null;
        }

        /// <summary>
        /// Gets the Private URLs of the specified component.
        /// </summary>
        /// <param name="inComponentID">The component id</param>
        /// <returns><c>null</c> if the component is not registered.</returns>        
        public string[] GetComponentPrivateLocation(int inComponentID)
        {
            IComponent component = GetComponent(inComponentID);
            if ( component != null ) {
                return component.PrivateURL;
            }
            return null;
        }

        /// <summary>
        /// Gets the Public URLs of the specified component.
        /// </summary>
        /// <param name="inComponentID">The component id</param>
        /// <returns></returns>
        public string[] GetComponentPublicLocation(int inComponentID)
        {
            IComponent component = GetComponent(inComponentID);
            if ( component != null ) {
                return component.PublicURL;
            }
            return null;
        }

        /// <summary>
        /// Gets the host of the specified component only by IP Versions in the system default
        /// </summary>
        /// <param name="inComponentID">The component id</param>
        /// <returns><c>null</c> if the component is not registered.</returns> 
        public string GetComponentPhysicalHost(int inComponentID)
        {
            // Uses the system's default IP version, which is fetched once and then cached.
            return GetComponentPhysicalHost(GetComponent(inComponentID), SystemIPVersion);
        }

        /// <summary>
        /// Gets the host of the specified component only by IP Versions in the system default
        /// </summary>
        /// <param name="component">Component object</param>
        /// <returns><c>null</c> if the component is not registered.</returns> 
        public string GetComponentPhysicalHost(IComponent component, IPVersion version)
        {
            if ( component == null ) {
                return null;
            }
            string[] urlList = null;
            // Versions are compared by equality: None reads the IPv4 list, and any other value
            // that is neither IPv4 nor IPv6 leaves the list null and returns null.
            if ( version == IPVersion.IPv4 || version == IPVersion.None) {
                urlList = component.URLv4;
            }
            else if ( version == IPVersion.IPv6 ) {
                urlList = component.URLv6;
            }

            if ( urlList == null || urlList.Length == 0 ) {
                return null;
            }

            // A cluster always resolves to the host of its first URL, whatever this machine is. If
            // that first entry is empty, the method falls through and returns null.
            if ( component.IsCluster ) {
                if ( !string.IsNullOrEmpty(urlList[0]) ) {                    
                    //this instruction use Uri normalization for ipV6 format,
                    //some flexible ipV6 addresses result in one same address.
                    return new Uri(urlList[0]).DnsSafeHost.NormalizeIP();
                }
            }
            else {
                // Search correct host by IPAddress
                foreach ( string url in urlList ) {
                    // GetThisHost looks for a host registered for the component that is also an
                    // address of this machine. A null result leaves UriBuilder.Host empty, so the
                    // loop moves on to the next URL.
                    UriBuilder uri = new UriBuilder(url);
                    uri.Host = GetThisHost(component.ComponentID, uri.Uri.DnsSafeHost, version);
                    if ( !string.IsNullOrEmpty(uri.Host) ) {
                        return uri.Uri.DnsSafeHost.NormalizeIP();
                    }
                }
            }

            return null;
        }

        /// <summary>
        /// Collects the unicast addresses of every interface whose status is Up, IPv4 and IPv6
        /// mixed. It reads the live state each time it is called.
        /// </summary>
        public static IPAddress[] GetAllMachineIPAddr()
        {
            List<IPAddress> iPs = new List<IPAddress>();
            foreach ( System.Net.NetworkInformation.NetworkInterface item in System.Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces() ) {
                if ( item.OperationalStatus == System.Net.NetworkInformation.OperationalStatus.Up ) {
                    foreach ( var unicastIPAddressInformation in item.GetIPProperties().UnicastAddresses ) {
                        iPs.Add(unicastIPAddressInformation.Address);
                    }
                }
            }

            return iPs.ToArray();
        }

        

        /// <summary>
        /// The base service's host list for a component is fetched once, inside the lock, so the
        /// first caller for an ID waits on that remote call. The version must be a key of the
        /// returned inner dictionary, or the indexer throws. The method returns the first
        /// registered host whose normalized address matches one of this machine's addresses.
        /// </summary>
        private string GetThisHost(int componentID, string hostname, IPVersion version)
        {
            lock ( AllHosts ) {
                if ( !AllHosts.ContainsKey(componentID) ) {
                    AllHosts.Add(componentID, BaseService.GetAllHosts(componentID));
                }

                IPAddress[] ips = GetAllMachineIPAddr();

                foreach ( var item in AllHosts[componentID][version] ) {
                    string hostIP = new Uri("tcp://" + item.Key).DnsSafeHost.NormalizeIP(false);

                    foreach ( IPAddress ip in ips ) {
                        if ( hostIP == ip.ToString().NormalizeIP(false) )
                            return hostIP;
                    }
                }
            }

            return null;
        }

        /// <summary>
        /// Gets the complete url (full) of the specified component.
        /// </summary>
        /// <param name="inComponentID">The component id</param>
        /// <returns></returns>
        public string GetComponentPhysicalHostComplete(int inComponentID, IPVersion version)
        {
            IComponent component = GetComponent(inComponentID);
            if ( component == null ) {
                return null;
            }
            string[] urlList = null;
            // Unlike GetComponentPhysicalHost this tests flags. None is treated as IPv4.
            if ( version.HasFlag(IPVersion.IPv4)  || version == IPVersion.None ) {
                urlList = component.URLv4;
            }
            else if ( version.HasFlag(IPVersion.IPv6) ) {
                urlList = component.URLv6;
            }

            if ( urlList == null || urlList.Length == 0 ) {
                return null;
            }

            if ( component.IsCluster ) {
                if ( !string.IsNullOrEmpty(urlList[0]) ) {
                    // The cluster URL is returned exactly as stored, without the normalization
                    // that GetComponentPhysicalHost applies.
                    return urlList[0];
                }
            }
            else {
                // Search correct host by IPAddress
                foreach ( string url in urlList ) {
                    UriBuilder uri = new UriBuilder(url);
                    uri.Host = GetThisHost(inComponentID, uri.Uri.DnsSafeHost, version);
                    if ( !string.IsNullOrEmpty(uri.Host) ) {
                        // Returns the whole URL with only its host replaced by the matched local
                        // address. The scheme, port and path come from the registered URL.
                        return uri.ToString();
                    }
                }
            }
            return null;
        }
        #endregion        

        public void UpdateSystemLocation(string inDbSystemConnection, string inHostingDomain, Hashtable data)
        {
            // hostingDomain must be set before Components. For component 1001, Instance depends on
            // it, and so does the key the new table is stored under. The connection string is
            // decrypted by the property setter.
            DBSystemConnection = inDbSystemConnection;            
            hostingDomain = inHostingDomain;                        
            Components = data;
        }
        
        public void UpdateLocation(IInstance inInstance, Hashtable componentLocation)
        {
            // These three connections and the component table are stored under the caller's
            // current Instance. The runtime and historical reporting connections are not touched
            // here.
            DBProvisioningConnection = inInstance.ProvisioningConnection;
            DBLoggingConnection = inInstance.LoggingConnection;
            DBReportingConnection = inInstance.ReportingConnection;
            UpdateLocation(componentLocation);
        }

        protected void UpdateLocation(Hashtable componentLocation)
        {
            Components = componentLocation;
        }

        public void ClearComponentLocation()
        {
            // Stores null, so the next Components read loads the table again from BaseService.
            UpdateLocation(null);
        }
        public void UpdateComponentLocation(int inComponentID, string url)
        {
            // Reads the existing entry first so its other values carry over. Reading Components
            // may load the table from BaseService before this change is applied to it.
            IComponent component = new UpdatedComponent(inComponentID, url, Components[inComponentID] as IComponent);
            try {
                // Add throws for an existing key, and the handler then overwrites it, giving
                // insert-or-replace.
                Components.Add(inComponentID, component);
            }
            catch ( ArgumentException ) {
                Components[inComponentID] = component;
            }
        }        

        /// <summary>
        /// A component at a new URL; its other values come from the component it replaces.
        /// </summary>
        [Serializable]
        private class UpdatedComponent : IComponent
        {
            /// <summary>
            /// Only the URL list is replaced, with a single entry. URLv4, URLv6 and the cluster
            /// flag are copied, so endpoint and physical-host lookups keep using the previous
            /// lists. With no previous component, everything but the ID and URL stays null or
            /// false.
            /// </summary>
            public UpdatedComponent( int componentID, string url, IComponent replaced )
            {
                ComponentID = componentID;
                URL = new[] { url };
                if ( replaced != null ) {
                    URLv4 = replaced.URLv4;
                    URLv6 = replaced.URLv6;
                    Instance = replaced.Instance;
                    IsCluster = replaced.IsCluster;
                    PrivateURL = replaced.PrivateURL;
                    PublicURL = replaced.PublicURL;
                }
            }

            public int ComponentID { get; private set; }
            public string[] URL { get; private set; }
            public string[] URLv4 { get; private set; }
            public string[] URLv6 { get; private set; }
            public string Instance { get; private set; }
            public bool IsCluster { get; private set; }
            public string[] PrivateURL { get; private set; }
            public string[] PublicURL { get; private set; }
        }
        
        /// <summary>
        /// Gets the complete url (full) of the specified component.
        /// </summary>
        /// <param name="inComponentID">The component id</param>
        /// <returns></returns>
        public string GetComponentPhysicalHostComplete(int inComponentID)
        {
            return GetComponentPhysicalHostComplete(inComponentID, SystemIPVersion);
        }

        /// <summary>
        /// Indicate if the system with NAT is used
        /// For determine proper host for NAT
        /// </summary>
        public bool NAT {
            get {
                // The flag is looked up under GetInstanceFromContext but cached under Instance.
                // For component 1001 these can differ, because Instance then comes from
                // hostingDomain.
                bool? tNAT = GetInstanceLevelProperty(instanceNAT) as bool?;
                if ( tNAT == null ) {
                    string tInstance = HostingHelper.GetInstanceFromContext();
                    IInstance instanceConfiguration = BaseService.GetInstance(tInstance);
                    SetInstanceLevelProperty(instanceNAT, instanceConfiguration.NAT);
                    return instanceConfiguration.NAT;
                }
                return tNAT.Value;
            }            
        }

        #region IConversationLocation Members

        public IPVersion SystemIPVersion {
            get {
                if ( cacheSystemIPVersion == IPVersion.None ) {
                    cacheSystemIPVersion = BaseService.SystemIPVersion;
                }

                return cacheSystemIPVersion;
            }
        }
        public IPVersion AllowedIPVersions {
            get {
                if ( cacheAllowedIPVersions == IPVersion.None ) {
                    cacheAllowedIPVersions = BaseService.AllowedIPVersions;
                }

                return cacheAllowedIPVersions;
            }
        }
        public CommunicationProtocol QuareVexCommunicationProtocol {
            get {
                if ( cacheCommunicationProtocol == CommunicationProtocol.None ) {
                    cacheCommunicationProtocol = BaseService.QuareVexCommunicationProtocol;
                }

                return cacheCommunicationProtocol;
            }
        }
        public Dictionary<EntityType, IPEndPoint[]> Destinations {
            get {
                if ( cacheDestinations == null ) {
                    // Fetched for the system IP version on the first read and never refreshed by
                    // this class.
                    cacheDestinations = BaseService.GetAllDestinations(SystemIPVersion);
                }
                return cacheDestinations;
            }
        }
        /// <summary>
        /// Rerturn the system configuration parameters
        /// </summary>
        public ConfigurationParametersDS SystemConfigurationParameters {
            get {
                if ( cacheSystemConfigurationParameters == null ) {
                    // Loaded once from the base service and kept for later reads.
                    cacheSystemConfigurationParameters = BaseService.GetSystemConfigurationParameters();
                }
                return cacheSystemConfigurationParameters;
            }
        }

        #endregion
        /// <summary>
        /// Thrown by GetComponent when no component table can be obtained for the current instance.
        /// </summary>
        [Serializable]
        public class SystemDownException : Exception
        {
            public SystemDownException() {}
        }
        [Serializable]
        public class ComponentLocationNotFoundException : Exception
        {
            public ComponentLocationNotFoundException() {}
        }
    }
}
