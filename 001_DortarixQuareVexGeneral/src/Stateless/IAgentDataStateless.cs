/*
 * Per-agent configuration lookups that keep no state. Each call takes the agent ID, and the
 * extension config call also takes a host name and a domain name.
 */
using System.Collections.Generic;

namespace Dortarix.QuareVex.General.Stateless
{
    public interface IAgentDataStateless
    {
        string GetUserName(int agentID);
        string GetAgentName(int agentID);
        bool GetHasSoftPhone(int agentID);
        string GetDefaultSipAddress(int agentID);
        int GetRecordCallsPercentage(int agentID);
        int GetRecordScreenPercentage(int agentID);
        IAgentExtensionConfig GetAgentExtensionConfig(int agentID, string hostname, string domainName);
        ISite GetAgentSite(int agentID);
        bool GetAgentDataCallRecord(int agentID);
        bool GetAgentDataScreenRecord(int agentID);
        List<string> GetAgentDataOutgoingAddresses(int agentID);
        int GetMaxNumberSimultaneousInteractions(int agentID);
        /// <summary>
        /// The nullable bool lets an implementation return no value as well as true or false.
        /// </summary>
        bool? EnableServiceSelection(int agentID);
    }
}
