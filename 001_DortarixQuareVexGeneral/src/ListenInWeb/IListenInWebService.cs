/*
 * Listen-in contract. ListenIn starts a request for a service, an agent and a phone number and
 * returns an int request ID. The interface can also list started services and their agents'
 * states, and fetch callback info for a request by its ID.
 */
using System;
using Dortarix.QuareVex.General.Remoting;


namespace Dortarix.QuareVex.General.ListenInWeb
{
    /// <summary>
    /// Agent row for listen-in: ID, name, AgentState and an integer state time.
    /// </summary>
    public interface IListenInAgentInfo
    {
        int ID { get; set; }
        string Name { get; set; }
        AgentState State { get; set; }
        int StateTime { get; set; }
    }

    /// <summary>
    /// Callback that reports a request's ID, its state and an exception, if any.
    /// </summary>
    public interface IListenInCallBack
    {
        void ListenInCB(int requestID, object inner_state, Exception resultException);
    }

    public interface IListenInServiceInfo
    {
        int ID { get; set; }
        string Name { get; set; }
    }


    public interface IListenInWebService
	{
        int ListenIn(string url, object state, int serviceID, int agentID, string phoneNumber, bool currentCall, int timeout);
        ListenInServiceInfo[] GetStartedServices();
        ListenInAgentInfo[] GetServiceAgentsState(int serviceID);
        ObjectCB GetRequestIDCBInfo(int requestID);
	}
}
