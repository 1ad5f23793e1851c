/*
 * Agent-session reads and updates that keep no state. Every method except
 * ExecuteAgentSessionOperation takes an ID; they read session, service, agent, state, legs, call,
 * script and business outcome.
 */
namespace Dortarix.QuareVex.General.Stateless
{
    public interface IAgentSessionStateless
    {
        ISession GetSession(int agentSessionID);
        IService GetService(int agentSessionID);
        void SetService(int agentSessionID, IService service);
        IAgent GetAgent(int agentSessionID);
        AgentSessionState GetState(int agentSessionID);
        IInteractionLegList GetInteractionLegs(int agentSessionID);
        /// <summary>
        /// Unlike its neighbours, this method takes a sessionID, not an agentSessionID.
        /// </summary>
        IContactAddressList GetAddresses(int sessionID);
        ICall GetCall(int agentSessionID);
        bool GetSendServiceOnAlerting(int agentSessionID); 
        bool GetOpenServiceScriptOnDeliver(int agentSessionID);
        IAgentSessionCanDo GetCanDoOperations(int agentSessionID);
        /// <summary>
        /// Arguments arrive as an untyped params array, so their count and types are not checked at
        /// compile time.
        /// </summary>
        void ExecuteAgentSessionOperation(params object[] args);
        int GetBusinessOutcome(int agentSessionID);
        void SetBusinessOutcome(int agentSessionID, int businessOutcome);
        int GetAddressTypeID(int agentSessionID);
        string GetScriptUrl(int agentSessionID);
    }
}
