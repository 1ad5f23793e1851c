// Settings of the back-end stand-in (standin.json): where it listens and the data it serves.
using System.Collections.Generic;
using System.IO;
using Newtonsoft.Json;

namespace BackEndStandIn
{
    public class Settings
    {
        public string Host = "127.0.0.1";
        public int RemotingPort;
        public int OneSocketPort;
        /// <summary>Component ids served by the stand-in itself, on OneSocketPort.</summary>
        public List<int> ServedComponents = new List<int>();
        /// <summary>Component ids of clients that listen, with their ports.</summary>
        public Dictionary<int, int> ClientComponents = new Dictionary<int, int>();
        public Dictionary<string, string> Connections = new Dictionary<string, string>();
        /// <summary>Service properties by service id.</summary>
        public Dictionary<int, Dictionary<string, object>> Services = new Dictionary<int, Dictionary<string, object>>();
        public List<int> Supervisors = new List<int>();
        /// <summary>Instances by (lower-case) name.</summary>
        public Dictionary<string, InstanceSettings> Instances = new Dictionary<string, InstanceSettings>();
        /// <summary>Trace parameters by profile (component) id.</summary>
        public Dictionary<long, Dortarix.Tools.Trace.TraceParameters> TraceProfiles = new Dictionary<long, Dortarix.Tools.Trace.TraceParameters>();

        public static Settings Load(string path)
        {
            return JsonConvert.DeserializeObject<Settings>(File.ReadAllText(path));
        }

        public string Url(int port)
        {
            return "http://" + Host + ":" + port + "/";
        }
    }

    public class InstanceSettings
    {
        public bool Nat;
        /// <summary>Connection strings by IInstance property name.</summary>
        public Dictionary<string, string> Connections = new Dictionary<string, string>();
    }
}
