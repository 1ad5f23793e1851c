/*
 * Gives callers IRouterService by forwarding each member as a remote request to a fixed component.
 * Each request names the calling method as the operation. Queries such as agent counts, queued
 * sessions, queue context and blocked-address checks block on SyncRequest and cast the reply.
 * ReEnqueue, the stuck-session check, callback registration, AssignService and the timer and
 * notification handlers go out through AsyncRequest without waiting. EnQueue and both DeQueue
 * overloads block even though EnQueue and the obsolete DeQueue take callbacks.
 */
using System;
using Dortarix.QuareVex.General.Remoting;

namespace Dortarix.QuareVex.General.Serialization.Proxys
{
    public class RouterServiceProxy : Proxy<IRouterService>, IRouterService
    {
        /// <summary>
        /// The target component is fixed here, unlike NotifierServiceProxy, whose caller passes it
        /// in. The first base argument is -1.
        /// </summary>
        public RouterServiceProxy() : base(-1, 2003)
        {
        }

        #region IRouterService Members

        public int AgentsLogged()
        {
            // Sends no arguments. The reply is unboxed to int, so a null reply throws.
            return (int)SyncRequest(System.Reflection.MethodBase.GetCurrentMethod().Name);
        }

        public int AgentsAvailableInService(int serviceID)
        {
            return (int)SyncRequest(System.Reflection.MethodBase.GetCurrentMethod().Name, serviceID);
        }

        /// <summary>
        /// Shares the remote name AgentsAvailableInService with the one-argument overload. The
        /// extra string is what lets the remote side pick this version.
        /// </summary>
        public int AgentsAvailableInService(int serviceID, string skillName)
        {
            return (int)SyncRequest(System.Reflection.MethodBase.GetCurrentMethod().Name, serviceID, skillName);
        }

        public int AgentsReadyInService(int serviceID)
        {
            return (int)SyncRequest(System.Reflection.MethodBase.GetCurrentMethod().Name, serviceID);
        }

        public int AgentsReadyInService(int serviceID, string skillName)
        {
            return (int)SyncRequest(System.Reflection.MethodBase.GetCurrentMethod().Name, serviceID, skillName);
        }

        public int SessionsQueued(int serviceID)
        {
            return (int)SyncRequest(System.Reflection.MethodBase.GetCurrentMethod().Name, serviceID);
        }

        public bool IsSessionInRouter(int sessionID)
        {
            return (bool)SyncRequest(System.Reflection.MethodBase.GetCurrentMethod().Name, sessionID);
        }

        public QueueContext GetQueueContextBySessionID(int sessionID)
        {
            // This is a reference cast, so a null reply gives a null QueueContext, while a reply
            // of another type throws InvalidCastException.
            return (QueueContext)SyncRequest(System.Reflection.MethodBase.GetCurrentMethod().Name, sessionID);
        }

        public void EnQueue(RemoteCallBackHandler cb, object state, ISession session, IService service, IQueueContext context)
        {
            // Blocks until the router answers even though a callback is supplied. cb and state
            // travel to the remote side as ordinary arguments and are not invoked here.
            SyncRequest(System.Reflection.MethodBase.GetCurrentMethod().Name, cb, state, session, service, context);
        }

        [Obsolete("This method is deprecated. Use the DeQueue overload without callback because the operation is synchronous in the current version.")]
        public void DeQueue(RemoteCallBackHandler cb, object state, ISession session)
        {
            // Sends the same remote name as the bool overload but with three arguments, and drops
            // whatever the remote side returns.
            SyncRequest(System.Reflection.MethodBase.GetCurrentMethod().Name, cb, state, session);
        }

        public bool DeQueue(ISession session)
        {
            return (bool)SyncRequest(System.Reflection.MethodBase.GetCurrentMethod().Name, session);
        }

        public void ReEnqueue(RemoteCallBackHandler cb, object state, ISession session, IService service, IQueueContext context)
        {
            // Unlike EnQueue, this returns without waiting, so the caller learns the outcome only
            // if the remote side invokes cb.
            AsyncRequest(System.Reflection.MethodBase.GetCurrentMethod().Name, cb, state, session, service, context);
        }

        public int LastAgent(int service, string ani)
        {
            return (int)SyncRequest(System.Reflection.MethodBase.GetCurrentMethod().Name, service, ani);
        }

        /// <summary>
        /// The two LastAgent overloads differ only in the type of the second argument, string ani
        /// or int contactID, which decides the remote overload.
        /// </summary>
        public int LastAgent(int service, int contactID)
        {
            return (int)SyncRequest(System.Reflection.MethodBase.GetCurrentMethod().Name, service, contactID);
        }

        public bool IsBlockedAddress(int serviceID, string address, InteractionMediaType media)
        {
            return (bool)SyncRequest(System.Reflection.MethodBase.GetCurrentMethod().Name, serviceID, address, media);
        }

        public void ReqSessionStuckedVerification(ISession session, IService service, IAgent agent)
        {
            AsyncRequest(System.Reflection.MethodBase.GetCurrentMethod().Name, session, service, agent);
        }

        public void RegisterForNoAgentsOnServiceEvent(ISession sessionID, IService service, IAgent agent, RemoteCallBackHandler callback)
        {
            // Registration is fire-and-forget. The callback is sent along as an argument for the
            // remote side to use later.
            AsyncRequest(System.Reflection.MethodBase.GetCurrentMethod().Name, sessionID, service, agent, callback);
        }

        public void SessionDeliverCB(object source, object state, ICallBackResult result)
        {
            // This and the handlers below take the (source, state, result) callback shape. Each
            // forwards its call to the remote router without waiting, so the thread that raised
            // the callback is not held.
            AsyncRequest(System.Reflection.MethodBase.GetCurrentMethod().Name, source, state, result);
        }

        public void UnlockTimerCallback(object source, object state, ICallBackResult result)
        {
            AsyncRequest(System.Reflection.MethodBase.GetCurrentMethod().Name, source, state, result);
        }

        public void SetTimerCB(object source, object state, ICallBackResult result)
        {
            AsyncRequest(System.Reflection.MethodBase.GetCurrentMethod().Name, source, state, result);
        }

        public void EvaluateCascadesCB(object source, object state, ICallBackResult result)
        {
            AsyncRequest(System.Reflection.MethodBase.GetCurrentMethod().Name, source, state, result);
        }

        public void SessionRejectCB(object source, object state, ICallBackResult result)
        {
            AsyncRequest(System.Reflection.MethodBase.GetCurrentMethod().Name, source, state, result);
        }


        public void DeliverRetryOnOperationsOverloadTimerCB(object source, object state, ICallBackResult result)
        {
            AsyncRequest(System.Reflection.MethodBase.GetCurrentMethod().Name, source, state, result);
        }


        public void OnAnyNotification(object source, NotifierServiceEventArgs e)
        {
            // Forwards a notifier event to the router without waiting for it to be handled.
            AsyncRequest(System.Reflection.MethodBase.GetCurrentMethod().Name, source, e);
        }


        public void AssignService(int sessionID, RemoteCallBackHandler callBack, object state, int serviceID, string name, string dnis, string sessionTo, string SNI)
        {
            // All eight arguments are sent positionally in this order, so the remote AssignService
            // must take them in the same order.
            AsyncRequest(System.Reflection.MethodBase.GetCurrentMethod().Name, sessionID, callBack, state, serviceID, name, dnis, sessionTo, SNI);
        }

        #endregion
    }
}
