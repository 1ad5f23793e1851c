using System;
using System.Collections;
using System.Xml.Serialization;

using Dortarix.QuareVex.General;
using Dortarix.QuareVex.General.Remoting;

using Dortarix.Tools;

namespace Dortarix.QuareVex.General
{

    /// <summary>
    /// Public interface to contain the RouterService sent through the Remoting Channel.
    /// </summary>
    public interface IRouterService
    {

        /// <summary>
        /// Get the Number of Agents logged.
        /// </summary>
        /// <returns>Count(int) = the Number of Agents logged.</returns>
        int AgentsLogged();

        /// <summary>
        /// Get the Number of Agents in a Service.
        /// </summary>
        /// <param name="serviceID"></param>
        /// <returns></returns>
        int AgentsAvailableInService(int serviceID);

        /// <summary>
        /// Get the Number of Agents in a Service filtered by a Skill.
        /// </summary>
        /// <param name="serviceID"></param>
        /// <param name="skillName"></param>
        /// <returns></returns>
        int AgentsAvailableInService(int serviceID, string skillName);

        /// <summary>
        /// Get the Number of Agents Ready in a Service.
        /// </summary>
        /// <param name="serviceID">ID of the Service.</param>
        /// <returns></returns>
        int AgentsReadyInService(int serviceID);

        /// <summary>
        /// Like the overload above, but counts only agents that have the named skill.
        /// </summary>
        int AgentsReadyInService(int serviceID, string skillName);

        /// <summary>
        /// Number of sessions waiting in the given service's queue.
        /// </summary>
        int SessionsQueued(int serviceID);

        /// <summary>
        /// Timer callback that the router uses for unlock handling.
        /// </summary>
        void UnlockTimerCallback(Object source, Object state, ICallBackResult result);

        /// <summary>
        /// Store a Session in a Queue. Then is Enqueued asynchronously.
        /// </summary>
        /// <param name="cb">Callback3 to be Executed on Session Enqueueing.</param>
        /// <param name="state"></param>
        /// <param name="session">Session to be Enqueued.</param>
        /// <param name="service">Service where to store the Session Queue.</param>
        /// <param name="context">Context of the Queue.</param>
        void EnQueue(RemoteCallBackHandler cb, object state, ISession session, IService service, IQueueContext context);

        /// <summary>
        /// Remove a Session from the Queue.
        /// </summary>
        /// <param name="cb">Callback3 to be executed on Session Dequeueing.</param>
        /// <param name="state"></param>
        /// <param name="session">Session to be Removed from the Queue.</param>
        [Obsolete("This method is deprecated. Use the DeQueue overload without callback because the operation is synchronous in the current version.")]
        void DeQueue(RemoteCallBackHandler cb, object state, ISession session);

        /// <summary>
        /// Remove a Session from the Queue.
        /// </summary>
        /// <param name="session">Session to be removed from the queue.</param>
        /// <returns>If the session was succesfully removed.</returns>
        bool DeQueue(ISession session);

        /// <summary>
        /// Schedules the Session to be psed again through the queue at the date specified.
        /// </summary>
        /// <param name="cb">Callback.</param>
        /// <param name="state"></param>
        /// <param name="session">Session to be rescheduled.</param>
        /// <param name="service">Service where to store the Session Queue.</param>
        /// <param name="context">Context of the Queue.</param>
        void ReEnqueue(RemoteCallBackHandler cb, object state, ISession session, IService service, IQueueContext context);

        /// <summary>
        /// Get a Session by ANI.
        /// </summary>
        /// <param name="service">Service ID of the session.</param>
        /// <param name="ani">Ani.</param>
        /// <returns>ID of last agent who handled that call.</returns>
        int LastAgent(int service, string ani);

        /// <summary>
        /// Get a Session by ContactID.
        /// </summary>
        /// <param name="service">Service ID of the session.</param>
        /// <param name="contactID">Contact ID.</param>
        /// <returns>ID of last agent who handled that call.</returns>
        int LastAgent(int service, int contactID);

        /// <summary>
        /// Sets the Sessions Service and Application Session Name.
        /// </summary>
        /// <param name="sessionID">ID of the Session to be affected.</param>
        /// <param name="callBack">Callback to be called when method returns.</param>
        /// <param name="state">Callback state.</param>
        /// <param name="serviceID">Service ID.</param>
        /// <param name="name">Agent Application Name.</param>
        /// <param name="dnis">DNIS to be used.</param>
        /// <param name="sessionTo">To</param>
        /// <param name="SNI">Session Name</param>
        void AssignService(int sessionID, RemoteCallBackHandler callBack, object state, int serviceID, string name, string dnis, string sessionTo, string SNI);

        /// <summary>
        /// Tells whether an address is blocked for the given service and media type.
        /// </summary>
        bool IsBlockedAddress(int serviceID, string address, InteractionMediaType media);

        /// <summary>
        /// Asks for a check on whether a session is stuck between the service and the agent.
        /// </summary>
        void ReqSessionStuckedVerification(ISession session, IService service, IAgent agent);

        /// <summary>
        /// The callback is invoked if the service runs out of agents while this session is waiting.
        /// Despite its name, the sessionID parameter takes a session object.
        /// </summary>
        void RegisterForNoAgentsOnServiceEvent(ISession sessionID, IService service, IAgent agent, RemoteCallBackHandler callback);

        /// <summary>
        /// Checks if a Session is in the Router, On Hold state.
        /// </summary>
        /// <param name="sessionID">Session ID to check.</param>
        /// <returns>If a Session is in the Router, On Hold state.</returns>
        bool IsSessionInRouter(int sessionID);

        /// <summary>
        /// Find a Queue Context by it's Session ID.
        /// </summary>
        /// <param name="sessionID">Session ID.</param>
        /// <returns>QueueContext of the Session ID.</returns>
        QueueContext GetQueueContextBySessionID(int sessionID);

        /// <summary>
        /// This and the methods below are callbacks used by the router, exposed so that they can be
        /// invoked remotely.
        /// </summary>
        void SessionDeliverCB(Object source, Object state, ICallBackResult result);

        void SetTimerCB(Object source, Object state, ICallBackResult result);

        void EvaluateCascadesCB(Object source, Object state, ICallBackResult result);

        void SessionRejectCB(Object source, Object state, ICallBackResult result);

        /// <summary>
        /// Fires when a delivery is retried after the operations were overloaded.
        /// </summary>
        void DeliverRetryOnOperationsOverloadTimerCB(Object source, Object state, ICallBackResult result);

        void OnAnyNotification(Object source, NotifierServiceEventArgs e);

    }
}
