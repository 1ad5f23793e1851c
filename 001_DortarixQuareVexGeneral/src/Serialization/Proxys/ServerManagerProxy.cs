using System;
using System.Collections.Generic;
using System.Net;
using System.Collections;
using System.Reflection;
using Dortarix.Tools;
using Dortarix.QuareVex.General.BroadcastMessage;
using Dortarix.QuareVex.General.Remoting;

namespace Dortarix.QuareVex.General.Serialization.Proxys
{
	/// <summary>
	/// Proxy using for communications with the remote <c>ServerManager</c> class running on the RemotingServer component.
	/// </summary>
	public class ServerManagerProxy : Proxy<IServerManager>, IServerManager
	{
		/// <summary>
		/// Proxy constructor.
		/// </summary>
		public ServerManagerProxy()
			: base(-1, 2006) { }

		/// <summary>
		/// Call <c>ServerManager.AgentLogin(RemoteCallBackHandler, object, IEntity, string, string, RemoteCallBackHandler, object, string, string, string string, RemoteCallBackHandler)</c> method.
		/// </summary>
		public void AgentLogin(RemoteCallBackHandler cb, object state, IEntity agentEntity, string userName, string password, RemoteCallBackHandler notificationsCB, object screenRecordingHostData, string machineName, string domainName, string extension, RemoteCallBackHandler setExtensionCB)
		{
			// The password is passed through AESHelper.EncryptString before it goes into the
			// request arguments. The call is async, so this method returns nothing and the outcome
			// arrives through cb.
			AsyncRequest(MethodBase.GetCurrentMethod().Name, cb, state, agentEntity, userName, AESHelper.EncryptString(password), notificationsCB, screenRecordingHostData, machineName, domainName, extension, setExtensionCB);
		}

		/// <summary>
		/// Call <c>ServerManager.AgentLogin(RemoteCallBackHandler, object, , IEntity string, RemoteCallBackHandler, object, string, string, string, RemoteCallBackHandler)</c> method.
		/// </summary>
		public void AgentLogin(RemoteCallBackHandler cb, object state, IEntity agentEntity, string userName, RemoteCallBackHandler notificationsCB, object screenRecordingHostData, string machineName, string domainName, string extension, RemoteCallBackHandler setExtensionCB)
		{
			// This overload carries no password argument. The remote side picks the matching
			// AgentLogin by method name and argument list.
			AsyncRequest(MethodBase.GetCurrentMethod().Name, cb, state, agentEntity, userName, notificationsCB, screenRecordingHostData, machineName, domainName, extension, setExtensionCB);
		}

		/// <summary>
		/// Call <c>ServerManager.GetNotReadyReasons()</c> method.
		/// </summary>
		public IServiceNotReadyReasonList GetNotReadyReasons() { return (IServiceNotReadyReasonList)SyncRequest(MethodBase.GetCurrentMethod().Name); }

		/// <summary>
		/// Call <c>ServerManager.GetBusinessOutcomeTree(int)</c> method.
		/// </summary>
		public IBusinessOutcomeNode GetBusinessOutcomeTree(int serviceID) { return (IBusinessOutcomeNode)SyncRequest(MethodBase.GetCurrentMethod().Name, serviceID); }

		/// <summary>
		/// Call <c>ServerManager.GetAgentByID(int)</c> method.
		/// </summary>
		public IAgent GetAgentByID(int agentID) { return (IAgent)SyncRequest(MethodBase.GetCurrentMethod().Name, agentID); }

		/// <summary>
		/// Call <c>ServerManager.GetAgentSessionByID(int)</c> method.
		/// </summary>
		public IAgentSession GetAgentSessionByID(int agentSessionID) { return (IAgentSession)SyncRequest(MethodBase.GetCurrentMethod().Name, agentSessionID); }

		/// <summary>
		/// Call <c>ServerManager.GetSessionByID(int)</c> method.
		/// </summary>
		public ISession GetSessionByID(int sessionID) { return (ISession)SyncRequest(MethodBase.GetCurrentMethod().Name, sessionID); }

		/// <summary>
		/// Call <c>ServerManager.GetServiceByID(int)</c> method.
		/// </summary>
		public IService GetServiceByID(int serviceID) { return (IService)SyncRequest(MethodBase.GetCurrentMethod().Name, serviceID); }

		/// <summary>
		/// Call <c>ServerManager.AddressBook</c> property.
		/// </summary>
        public IAddressBook AddressBook { get { return (IAddressBook)SyncRequest(MethodBase.GetCurrentMethod().Name); } }

		/// <summary>
		/// Call <c>ServerManager.LoadContact(Nullable{int},int,string,DateTimeObject,int,int,int)</c> method.
		/// </summary>
		public bool LoadContact(int? contactID, int serviceID, string address, DateTimeObject date, int priority, int agentID, int addressTypeID) { return (bool)SyncRequest(MethodBase.GetCurrentMethod().Name, contactID, serviceID, address, date, priority, agentID, addressTypeID); }

		/// <summary>
		/// Call <c>ServerManager.LoadContact(Nullable{int},int,string,DateTimeObject,int,int,int,string)</c> method.
		/// </summary>
		public bool LoadContact(int? contactID, int serviceID, string address, DateTimeObject date, int priority, int agentID, int addressTypeID, string timezone) { return (bool)SyncRequest(MethodBase.GetCurrentMethod().Name, contactID, serviceID, address, date, priority, agentID, addressTypeID, timezone); }

		/// <summary>
		/// Call <c>ServerManager.LoadContact(ContactIdentifier,int,string,DateTimeObject,int,int,int)</c> method.
		/// </summary>
		public bool LoadContact(ContactIdentifier contact, int serviceID, string address, DateTimeObject date, int priority, int agentID, int addressTypeID) { return (bool)SyncRequest(MethodBase.GetCurrentMethod().Name, contact, serviceID, address, date, priority, agentID, addressTypeID); }

		/// <summary>
		/// Call <c>ServerManager.LoadContact(int,string,DateTimeObject,int,int,int)</c> method.
		/// </summary>
		public bool LoadContact(int serviceID, string address, DateTimeObject date, int priority, int agentID, int addressTypeID) { return (bool)SyncRequest(MethodBase.GetCurrentMethod().Name, serviceID, address, date, priority, agentID, addressTypeID); }

		/// <summary>
		/// Call <c>ServerManager.ListenIn(RemoteCallBackHandler,object,int,string)</c> method.
		/// </summary>
		public bool ListenIn(RemoteCallBackHandler cb, object state, int agentID, string listenerAddress) { return (bool)SyncRequest(MethodBase.GetCurrentMethod().Name, cb, state, agentID, listenerAddress); }

		/// <summary>
		/// Call <c>ServerManager.ListenIn(RemoteCallBackHandler,ListenInMode,object,int,int,string,int,bool)</c> method.
		/// </summary>
		public int ListenIn(RemoteCallBackHandler cb, ListenInMode listenInMode, object state, int serviceID, int agentID, string phoneNumber, int timeout, bool currentCall) { return (int)SyncRequest(MethodBase.GetCurrentMethod().Name, cb, listenInMode, state, serviceID, agentID, phoneNumber, timeout, currentCall); }

		/// <summary>
		/// Call <c>ServerManager.ListenIn(RemoteCallBackHandler,object,int,int,string,int,bool)</c> method.
		/// </summary>
		public int ListenIn(RemoteCallBackHandler cb, object state, int serviceID, int agentID, string phoneNumber, int timeout, bool currentCall) { return (int)SyncRequest(MethodBase.GetCurrentMethod().Name, cb, state, serviceID, agentID, phoneNumber, timeout, currentCall); }

		/// <summary>
		/// Call <c>ServerManager.PauseListenIn(int)</c> method.
		/// </summary>
		public void PauseListenIn(int listenInRequestID) { AsyncRequest(MethodBase.GetCurrentMethod().Name, listenInRequestID); }

		/// <summary>
		/// Call <c>ServerManager.ResumeListenIn(int,RemoteCallBackHandler,object)</c> method.
		/// </summary>
		public void ResumeListenIn(int listenInRequestID, RemoteCallBackHandler cb, object state) { AsyncRequest(MethodBase.GetCurrentMethod().Name, listenInRequestID, cb, state); }

		/// <summary>
		/// Call <c>ServerManager.RemoveListenIn(int)</c> method.
		/// Remove a Listen In request.
		/// </summary>
		public void RemoveListenIn(int listenInRequestID) { AsyncRequest(MethodBase.GetCurrentMethod().Name, listenInRequestID); }

		/// <summary>
		/// Call <c>ServerManager.GetActiveListenInRequests()</c> method.
		/// Gets a list of request still attending calls.
		/// </summary>
		public IList<int> GetActiveListenInRequests() { return (IList<int>)SyncRequest(MethodBase.GetCurrentMethod().Name); }

		/// <summary>
		/// Call <c>ServerManager.GetAgentIDByUsername(string)</c> method.
		/// </summary>
		public int GetAgentIDByUsername(string username) { return (int)SyncRequest(MethodBase.GetCurrentMethod().Name, username); }

		/// <summary>
		/// Call <c>ServerManager.GetAddressTypes(int)</c> method.
		/// </summary>
		public Hashtable GetAddressTypes(int sessionID) { return (Hashtable)SyncRequest(MethodBase.GetCurrentMethod().Name, sessionID); }

		/// <summary>
		/// Gets all the address types in the system.
		/// </summary>
		public List<IAddressTypeRule> GetAddressTypesDetails(int sessionID) { return (List<IAddressTypeRule>)SyncRequest(MethodBase.GetCurrentMethod().Name, sessionID); }

		/// <summary>
		/// Call <c>ServerManager.GetAgentLogs(int)</c> method.
		/// </summary>
		public LogFile[] GetAgentLogs(int agentID) { return (LogFile[])SyncRequest(MethodBase.GetCurrentMethod().Name, agentID); }

		/// <summary>
		/// Call <c>ServerManager.UploadAgentLogs(int,LogFile[],RemoteCallBackHandler)</c> method.
		/// </summary>
		public void UploadAgentLogs(int agentID, LogFile[] logs, RemoteCallBackHandler cb) { AsyncRequest(MethodBase.GetCurrentMethod().Name, agentID, logs, cb); }       

		/// <summary>
		/// Call <c>ServerManager.GetMessagesByAgent</c> method.
		/// </summary>
		/// <param name="agentID">The agent ID.</param>
		/// <param name="filter">The filter.</param>
		/// <param name="pageIndex">Index of the page.</param>
		/// <param name="pageSize">Size of the page.</param>
		/// <returns>A list of <see cref="BroadcastMessage.MessageList"/></returns>
		public MessageList GetMessagesByAgent(int agentID, MessageFilter filter, int pageIndex, int pageSize) { return (MessageList)SyncRequest(MethodBase.GetCurrentMethod().Name, agentID, filter, pageIndex, pageSize); }

		/// <summary>
		/// Call <c>ServerManager.GetMessagesBySupervisor</c> method.
		/// </summary>
		/// <param name="supervisorID">The supervisor ID.</param>
		/// <param name="filter">The filter.</param>
		/// <param name="pageIndex">Index of the page.</param>
		/// <param name="pageSize">Size of the page.</param>
		/// <returns>A list of <see cref="BroadcastMessage.MessageList"/></returns>
		public ExtendedMessageList GetMessagesBySupervisor(int supervisorID, MessageFilter filter, int pageIndex, int pageSize)
		{ return (ExtendedMessageList)SyncRequest(MethodBase.GetCurrentMethod().Name, supervisorID, filter, pageIndex, pageSize); }

		/// <summary>
		/// Call <c>ServerManager.GetShelfCategories()</c> method.
		/// Gets the Shelf Categories.
		/// </summary>
		public Shelf.Category[] GetShelfCategories() { return (Shelf.Category[])SyncRequest(MethodBase.GetCurrentMethod().Name); }

		/// <summary>
		/// Call <c>ServerManager.GetIMMessages(int,int)</c> method.
		/// </summary>
		public List<IMMessage> GetIMMessages(int interactionID, int excludeInteractionLegID) { return (List<IMMessage>)SyncRequest(MethodBase.GetCurrentMethod().Name, interactionID, excludeInteractionLegID); }

		/// <summary>
		/// Call <c>ServerManager.AutomaticLogout(List{int})</c> method.
		/// </summary>
		public bool AutomaticLogout(List<int> agentsToLogout) { return (bool)SyncRequest(MethodBase.GetCurrentMethod().Name, agentsToLogout); }

		/// <summary>
		/// Call <c>ServerManager.AutomaticBreaks(List{AgentScheduledBreak},int)</c> method.
		/// </summary>
		public bool AutomaticBreaks(List<AgentScheduledBreak> agentsToBreak, int notReadyReason) { return (bool)SyncRequest(MethodBase.GetCurrentMethod().Name, agentsToBreak, notReadyReason); }

		/// <summary>
		/// Call <c>ServerManager.GetBlacklistedGatewayIds()</c> method.
		/// </summary>
		/// <returns>A list of gateway ids.</returns>
		public List<int> GetBlacklistedGatewayIds() { return (List<int>)SyncRequest(MethodBase.GetCurrentMethod().Name); }

		/// <summary>
		/// Call <c>GetAgentSite(string, string, string, IPEndPoint)</c> method.
		/// </summary>
		public int GetAgentSite(string userName, string hostname, string domainName, IPEndPoint agentIPAddress)
		{ return (int)SyncRequest(MethodBase.GetCurrentMethod().Name, userName, hostname, domainName, agentIPAddress); }

		/// <summary>
		/// Gets a address book based on the filter.
		/// </summary>
		/// <param name="filter">The filter.</param>
		/// <returns>The address book.</returns>
		public IAddressBook GetAddressBook(Func<IAddressBookItem, bool> filter)
		{ return (IAddressBook)SyncRequest(MethodBase.GetCurrentMethod().Name, filter); }

		/// <summary>
		/// Gets a address book based on the filter.
		/// </summary>
		/// <param name="filter">The filter.</param>
		/// <returns>The address book.</returns>
		public IAddressBook GetAddressBook(SearchFilter<IAddressBookItem> filter)
		{ return (IAddressBook)SyncRequest(MethodBase.GetCurrentMethod().Name, filter); }

		/// <summary>
		/// Gets the agent session using the ID of the interaction leg.
		/// </summary>
		/// <param name="interactionLegID">The interaction leg ID.</param>
		/// <returns>The agent session.</returns>
		public IAgentSession GetAgentSessionByInteractionLegID(int interactionLegID)
		{ return (IAgentSession)SyncRequest(MethodBase.GetCurrentMethod().Name, interactionLegID); }

		/// <summary>
		/// Gets the templates.
		/// </summary>
		/// <param name="interactionLeg">The interaction leg.</param>
		/// <returns></returns>
		public IList<ITemplate> GetTemplates(IInteractionLeg interactionLeg)
		{ return (IList<ITemplate>)SyncRequest(MethodBase.GetCurrentMethod().Name, interactionLeg); }

		/// <summary>
		/// Gets the signatures.
		/// </summary>
		/// <param name="interactionLeg">The interaction leg.</param>
		/// <returns></returns>
		public ISignatureList GetSignatures(IInteractionLeg interactionLeg)
		{ return (ISignatureList)SyncRequest(MethodBase.GetCurrentMethod().Name, interactionLeg); }

		/// <summary>
		/// Template to transcript IM Conversations
		/// </summary>
		/// <param name="serviceID">Service ID for which is configured the agent's language</param>
		/// <returns>The specific language template.</returns>
		public ITemplate GetIMConverstationTemplate(int serviceID)
		{ return (ITemplate)SyncRequest(MethodBase.GetCurrentMethod().Name, serviceID); }

        /// <summary>
        /// Gets the calls with more than 15 seconds that will soon timeout to Virtual Agent.
        /// </summary>
        public List<int> GetSessionsTimeout(int inboundTimeout = 15, int outboundTimeout = 30, int emailTimeout = 60) { return (List<int>)SyncRequest(MethodBase.GetCurrentMethod().Name, inboundTimeout, outboundTimeout, emailTimeout); }

        /// <summary>
        /// Gets sessions' IDs.
        /// </summary>
        public List<int> GetSessions() { return (List<int>)SyncRequest(MethodBase.GetCurrentMethod().Name); }

        /// <summary>
        /// Gets the agents' first and last status update times.
        /// </summary>
        public Dictionary<int, AgentServerStatus> GetAgentServerStatuses(List<int> agents) { return (Dictionary<int, AgentServerStatus>)SyncRequest(MethodBase.GetCurrentMethod().Name, agents); }
	}
}
