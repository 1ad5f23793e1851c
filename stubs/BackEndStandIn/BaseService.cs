// The stand-in's base service, published over .NET Remoting: it answers what LocationStorage asks
// (component locations and hosts, destinations, IP versions, connection strings, instances) from
// standin.json; every other member refuses plainly.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Net;
using Dortarix.QuareVex.General;
using Dortarix.QuareVex.General.Storage.Location;
using Dortarix.Tools;
using Dortarix.Tools.Remoting;

namespace BackEndStandIn
{
    public class BaseService : MarshalForeverBase, IBaseService
    {
        public readonly Settings Settings;
        private readonly Hashtable components = new Hashtable();

        public BaseService(Settings settings)
        {
            Settings = settings;
            foreach (int id in Settings.ServedComponents)
            {
                components[id] = new StandInComponent(id, Settings.Url(settings.OneSocketPort));
            }
            foreach (var client in Settings.ClientComponents)
            {
                components[client.Key] = new StandInComponent(client.Key, Settings.Url(client.Value));
            }
        }

        private static Exception Refused()
        {
            return new NotSupportedException("The back-end stand-in does not serve this member of IBaseService.");
        }

        private string Connection(string name)
        {
            string value;
            if (!Settings.Connections.TryGetValue(name, out value))
            {
                throw Refused();
            }
            return value;
        }

        public string GetHostName(int componentID, string[] hostsAndIPs) { throw Refused(); }
        public System.Collections.Generic.Dictionary<Dortarix.Tools.IPVersion, System.Collections.Generic.List<System.Collections.Generic.KeyValuePair<string, int>>> GetAllHosts(int componentID)
        {
            var v4 = new List<KeyValuePair<string, int>>();
            StandInComponent component = components[componentID] as StandInComponent;
            if (component != null)
            {
                Uri uri = new Uri(component.URLv4[0]);
                v4.Add(new KeyValuePair<string, int>(uri.Host + ":" + uri.Port, 1));
            }
            return new Dictionary<IPVersion, List<KeyValuePair<string, int>>> { { IPVersion.IPv4, v4 }, { IPVersion.IPv6, new List<KeyValuePair<string, int>>() } };
        }
        public System.Collections.Generic.Dictionary<Dortarix.Tools.EntityType, System.Net.IPEndPoint[]> GetAllDestinations(Dortarix.Tools.IPVersion ipVersion)
        {
            var destinations = new Dictionary<EntityType, IPEndPoint[]>();
            foreach (StandInComponent component in components.Values)
            {
                destinations[(EntityType)component.ComponentID] = new[] { LocationStorage.StringToEndPoint(component.URLv4[0]) };
            }
            return destinations;
        }
        public Dortarix.Tools.EntityType[] GetComponentsInApplication(string applicationName) { throw Refused(); }
        public System.Collections.Generic.Dictionary<int, System.Collections.Generic.List<Dortarix.QuareVex.General.PhysicalLocation>> GetAllPhysicalLocations(int componentAppID) { throw Refused(); }
        public string GetOwnSystemID() { throw Refused(); }
        public System.Collections.Generic.List<Dortarix.QuareVex.General.SystemIDInfo> GetSystemIDs() { throw Refused(); }
        public System.Collections.Generic.List<Dortarix.QuareVex.General.SystemIDInfo> GetConfigurationSystemIDs() { throw Refused(); }
        public System.Collections.Generic.List<Dortarix.QuareVex.General.MediaConfigurationParameter> GetMediaConfigurationParameters(int componentAppType, int componentAppID) { throw Refused(); }
        public string RuntimeSystemConnection { get { return Connection("RuntimeSystemConnection"); } }
        public string SystemConnection { get { return Connection("SystemConnection"); } }
        public string OneProxyConnection { get { return Connection("OneProxyConnection"); } }
        public string HostingDomain { get { throw Refused(); } }
        public string B2BDomain { get { throw Refused(); } }
        public void BootSystem() { throw Refused(); }
        public bool ShutdownSystem() { throw Refused(); }
        public void BootSystemCB(int componentID, bool result) { throw Refused(); }
        public Dortarix.QuareVex.General.SystemState SystemState { get { throw Refused(); } }
        public System.Collections.ArrayList CompleteSystemState { get { throw Refused(); } }
        public System.Collections.ArrayList CompleteAppState { get { throw Refused(); } }
        public Dortarix.QuareVex.General.IInstanceList Instances
        {
            get
            {
                var list = new Dortarix.QuareVex.General.Serialization.InstanceList();
                foreach (string name in Settings.Instances.Keys)
                {
                    list.Add(GetInstance(name));
                }
                return list;
            }
        }
        public Dortarix.QuareVex.General.IInstanceList InstancesEx { get { throw Refused(); } }
        public Dortarix.QuareVex.General.IInstanceList GetInstancesEx(bool readState) { throw Refused(); }
        public Dortarix.QuareVex.General.IInstance GetInstance(string instanceName)
        {
            InstanceSettings instance;
            if (!Settings.Instances.TryGetValue(instanceName, out instance))
            {
                throw Refused();
            }
            Func<string, string> connection = name => { string value; instance.Connections.TryGetValue(name, out value); return value; };
            return new Dortarix.QuareVex.General.Serialization.Instance(instanceName, connection("ProvisioningConnection"), connection("LoggingConnection"),
                connection("ReportingConnection"), connection("HistoricalReportingConnection"), false, false, true, instance.Nat, IPVersion.IPv4, connection("RuntimeConnection"));
        }
        public System.Collections.Hashtable SystemComponents { get { return components; } }
        public Dortarix.QuareVex.General.ConfigurationParametersDS GetSystemConfigurationParameters(int componentID) { throw Refused(); }
        public Dortarix.QuareVex.General.ConfigurationParametersDS GetSystemConfigurationParameters() { throw Refused(); }
        public Dortarix.QuareVex.General.ConfigurationParametersDS GetSystemSiteConfigurationParameters(int componentID, string physicalAddress) { throw Refused(); }
        public Dortarix.QuareVex.General.ConfigurationParametersDS GetSystemSiteConfigurationParametersByID(int componentID, int siteID) { throw Refused(); }
        public Dortarix.Tools.Trace.TraceParameters GetProfileTraceParameters(long profileID)
        {
            Dortarix.Tools.Trace.TraceParameters parameters;
            if (!Settings.TraceProfiles.TryGetValue(profileID, out parameters))
            {
                throw Refused();
            }
            return parameters;
        }
        /// <summary>What TraceClient reports, by report id: component name and memory trace.</summary>
        public readonly Dictionary<string, KeyValuePair<string, string>> Dumps = new Dictionary<string, KeyValuePair<string, string>>();

        /// <summary>A new report id; the component then sends its memory trace under it.</summary>
        public string Report(string componentName) { return Guid.NewGuid().ToString("N"); }
        public void Dumping(string reportID, string componentName, char[] memory)
        {
            lock (Dumps)
            {
                Dumps[reportID] = new KeyValuePair<string, string>(componentName, new string(memory));
            }
        }
        public System.Collections.Generic.Dictionary<string, string> GetSystemPhysicalLocationConfigurationParameters(int componentPhysicallLocationID) { throw Refused(); }
        public System.Collections.Generic.List<Dortarix.QuareVex.General.StoragePath> GetSystemPhysicalLocationStorage(int componentPhysicalLocationID) { throw Refused(); }
        public Dortarix.QuareVex.General.StoragePath GetStoragePath(int storageID) { throw Refused(); }
        public Dortarix.Tools.IPVersion SystemIPVersion { get { return IPVersion.IPv4; } }
        public Dortarix.Tools.IPVersion AllowedIPVersions { get { return IPVersion.IPv4; } }
        public Dortarix.Tools.CommunicationProtocol QuareVexCommunicationProtocol { get { return CommunicationProtocol.OneDortarix_2_0; } }
        public System.Collections.Generic.Dictionary<int, Dortarix.QuareVex.General.AnalysisService> AnalysisServiceInfo { get { throw Refused(); } }
        public System.Guid SystemGUID { get { throw Refused(); } }
        public System.Collections.Generic.List<Dortarix.QuareVex.General.SipSystemSecurityUser> GetSipSystemSecurityUsers { get { throw Refused(); } }
        public System.Collections.Generic.List<Dortarix.QuareVex.General.SipProxySecurityUser> GetSipProxySecurityUsers { get { throw Refused(); } }
        public System.Collections.Generic.IEnumerable<string> GetRuntimeConnections() { throw Refused(); }
        public string RuntimeConnection { get { return Connection("RuntimeConnection"); } }
        public string ProvisioningConnection { get { return Connection("ProvisioningConnection"); } }
        public string LoggingConnection { get { return Connection("LoggingConnection"); } }
        public string ReportingConnection { get { return Connection("ReportingConnection"); } }
        public string HistoricalReportingConnection { get { return Connection("HistoricalReportingConnection"); } }
        public void BootInstance() { throw Refused(); }
        public bool SuspendInstance() { throw Refused(); }
        public bool ForceShutdownInstance() { throw Refused(); }
        public void BootInstanceCB(int componentID, bool result) { throw Refused(); }
        public void SuspendInstanceCB(int componentID) { throw Refused(); }
        public Dortarix.QuareVex.General.InstanceState InstanceState { get { throw Refused(); } }
        public System.Collections.ArrayList CompleteInstanceState { get { throw Refused(); } }
        public System.Collections.Hashtable Components { get { return components; } }
        public bool GetAgentHasNAT(string userName, string hostName, string domainName) { throw Refused(); }
        public Dortarix.QuareVex.General.ConfigurationParametersDS GetInstanceConfigurationParameters(int componentID) { throw Refused(); }
        public Dortarix.QuareVex.General.ConfigurationParametersDS GetConfigurationParameters(int componentID) { throw Refused(); }
        public System.Collections.Generic.List<Dortarix.QuareVex.General.SipProvSecurityUser> GetProvisioningSecurityUsers(string instanceName) { throw Refused(); }
        public System.Collections.Generic.List<Dortarix.QuareVex.General.SipProvSecurityUser> GetProvisioningSecurityUsersFromAllInstances() { throw Refused(); }
        public Dortarix.QuareVex.General.IReportingServicesConfiguration GetReportingServicesConfiguration(string instanceName) { throw Refused(); }
        public void RunMaintenanceTasksBaseService() { throw Refused(); }
        public void RunCreateCleanUpTaskBaseService(string connectionString, string name, string version, string spName, string description) { throw Refused(); }
        public void RunCreatePostUpgradeTaskBaseService(string connectionString, string name, string version, string spName, string description) { throw Refused(); }
        public void RunCreatePostUpgradeTaskCodeBaseService(string connectionString, string name, string version, string codeName, string description) { throw Refused(); }
        public void DatawarehouseMaintenance(System.Collections.Generic.Dictionary<int, Dortarix.QuareVex.General.AnalysisService> analysisServiceInfo) { throw Refused(); }
        public void CubeMaintenance(System.Collections.Generic.Dictionary<int, Dortarix.QuareVex.General.AnalysisService> analysisServiceInfo, string reportingServicesLocation) { throw Refused(); }
        public int GetDataWarehouseExecutionTimeout() { throw Refused(); }
        public bool GetDataWarehouseSynchronous() { throw Refused(); }
        public void RefreshComponentLocation(Dortarix.QuareVex.General.IComponentLocationEventValue eventValue) { throw Refused(); }
        public void RefreshComponentLocation(Dortarix.QuareVex.General.INodeInfo nodeInfo) { throw Refused(); }
    }
}
