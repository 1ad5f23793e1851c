// A component location as the stand-in's base service reports it.
using System;
using Dortarix.QuareVex.General;

namespace BackEndStandIn
{
    [Serializable]
    public class StandInComponent : IComponent
    {
        public StandInComponent(int componentID, string url)
        {
            ComponentID = componentID;
            URL = URLv4 = PrivateURL = PublicURL = new[] { url };
            URLv6 = new string[0];
        }

        public int ComponentID { get; private set; }
        public string[] URL { get; private set; }
        public string[] URLv4 { get; private set; }
        public string[] URLv6 { get; private set; }
        public string Instance { get { return null; } }
        public bool IsCluster { get { return true; } }
        public string[] PrivateURL { get; private set; }
        public string[] PublicURL { get; private set; }
    }

    /// <summary>The result handed to a caller's RemoteCallBackHandler.</summary>
    [Serializable]
    public class CallBackResult : Dortarix.QuareVex.General.Remoting.ICallBackResult
    {
        public CallBackResult(object value)
        {
            Value = value;
        }

        public Exception Exception { get; set; }
        public object Value { get; private set; }
    }
}
