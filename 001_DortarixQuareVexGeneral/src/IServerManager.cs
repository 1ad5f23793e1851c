/*
 * Server-side entry point for agent operations. It covers login, and lookups of agents, agent
 * sessions, sessions and services by ID. It also handles contact loading, listen-in control, agent
 * logs, message and shelf queries, templates and signatures, automatic logout and breaks, and
 * session listings. AgentLogin, ListenIn, ResumeListenIn and UploadAgentLogs report through
 * RemoteCallBackHandler arguments. The other members return or act directly.
 */
using System;
using System.Net;
using System.Collections.Generic;

using Dortarix.QuareVex.General;
using Dortarix.QuareVex.General.BroadcastMessage;
using Dortarix.QuareVex.General.Remoting;
using Dortarix.QuareVex.General.Shelf;
using Dortarix.Tools;
using System.Collections;

namespace Dortarix.QuareVex.General
{

    public interface IServerManager
    {

        /// <summary>
        /// The two AgentLogin overloads differ only by the password parameter, which the second
        /// lacks. Both take notificationsCB and setExtensionCB besides cb.
        /// </summary>
        void AgentLogin(RemoteCallBackHandler cb, object state, IEntity agentEntity, string userName, string password, RemoteCallBackHandler notificationsCB, object screenRecordingHostData, String machineName, String domainName, string extension, RemoteCallBackHandler setExtensionCB);

        void AgentLogin(RemoteCallBackHandler cb, object state, IEntity agentEntity, string userName, RemoteCallBackHandler notificationsCB, object screenRecordingHostData, String machineName, String domainName, string extension, RemoteCallBackHandler setExtensionCB);

        IServiceNotReadyReasonList GetNotReadyReasons();

        IBusinessOutcomeNode GetBusinessOutcomeTree(int serviceID);

        IAgent GetAgentByID(int agentID);

        IAgentSession GetAgentSessionByID(int agentSessionID);

        ISession GetSessionByID(int sessionID);

        IService GetServiceByID(int serviceID);

        IAddressBook AddressBook { get; }

        /// <summary>
        /// There are four LoadContact overloads, each returning bool. The contact is given as a
        /// nullable int, the same plus a timezone string, a ContactIdentifier, or not at all.
        /// </summary>
        bool LoadContact(Nullable<int> contactID, int serviceID, string address, DateTimeObject date, int priority, int agentID, int addressTypeID);
        
        bool LoadContact(Nullable<int> contactID, int serviceID, string address, DateTimeObject date, int priority, int agentID, int addressTypeID, String timezone);

        bool LoadContact(ContactIdentifier contact, int serviceID, string address, DateTimeObject date, int priority, int agentID, int addressTypeID);

        bool LoadContact(int serviceID, string address, DateTimeObject date, int priority, int agentID, int addressTypeID);

        /// <summary>
        /// This overload returns bool. The two below return an int, the same type that
        /// PauseListenIn, ResumeListenIn and RemoveListenIn take as a request ID.
        /// </summary>
        bool ListenIn(RemoteCallBackHandler cb, object state, int agentID, string listenerAddress);

        int ListenIn(RemoteCallBackHandler cb, ListenInMode listenInMode, object state, int serviceID, int agentID, string phoneNumber, int timeout, bool currentCall);

        int ListenIn(RemoteCallBackHandler cb, object state, int serviceID, int agentID, string phoneNumber, int timeout, bool currentCall);

        void PauseListenIn(int listenInRequestID);

        void ResumeListenIn(int listenInRequestID, RemoteCallBackHandler cb, object state);

        IList<int> GetActiveListenInRequests();

        void RemoveListenIn(int requestID);

        int GetAgentIDByUsername(string username);

        Hashtable GetAddressTypes(int sessionID);

        List<IAddressTypeRule> GetAddressTypesDetails(int sessionID);

        LogFile[] GetAgentLogs(int agentID);

        void UploadAgentLogs(int agentID, LogFile[] logs, RemoteCallBackHandler cb);

        /// <summary>
        /// The agent and supervisor message queries page with pageIndex and pageSize. The
        /// supervisor form returns an ExtendedMessageList.
        /// </summary>
        MessageList GetMessagesByAgent(int agentID, MessageFilter filter, int pageIndex, int pageSize);

        ExtendedMessageList GetMessagesBySupervisor(int supervisorID, MessageFilter filter, int pageIndex, int pageSize);

        Category[] GetShelfCategories();

        List<IMMessage> GetIMMessages(int interactionID, int excludeInteractionLegID);

        bool AutomaticLogout(List<int> agentsToLogout);

        bool AutomaticBreaks(List<AgentScheduledBreak> agentsToBreak, int notReadyReason);

        List<int> GetBlacklistedGatewayIds();

        int GetAgentSite(string userName, string hostname, string domainName, IPEndPoint agentIPAddress);

        /// <summary>
        /// The filter is a delegate applied to each IAddressBookItem here, or a SearchFilter in the
        /// overload below.
        /// </summary>
        IAddressBook GetAddressBook(Func<IAddressBookItem, bool> filter);

        IAddressBook GetAddressBook(SearchFilter<IAddressBookItem> filter);

        IAgentSession GetAgentSessionByInteractionLegID(int interactionLegID);

        IList<ITemplate> GetTemplates(IInteractionLeg interactionLeg);

        ISignatureList GetSignatures(IInteractionLeg interactionLeg);

        ITemplate GetIMConverstationTemplate(int serviceID);

        /// <summary>
        /// The defaults 15, 30 and 60 are copied into each call site at compile time. Callers built
        /// against older defaults keep them until they are rebuilt.
        /// </summary>
        List<int> GetSessionsTimeout(int inboundTimeout = 15, int outboundTimeout = 30, int emailTimeout = 60);

        List<int> GetSessions();

        Dictionary<int, AgentServerStatus> GetAgentServerStatuses(List<int> agents);
    }

}
