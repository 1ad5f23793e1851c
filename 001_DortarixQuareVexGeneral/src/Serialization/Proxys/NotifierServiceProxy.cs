/*
 * Gives callers INotifierService by turning each call into a remote request that names the calling
 * method as the operation. Calls that return a value or must finish first use the blocking
 * SyncRequest: RegisterEntity, UnRegisterEntitySynch, CheckRegistration and
 * RefreshComponentLocation. UnRegisterEntity, SendNotification, TerminateSequencer and
 * KeepAliveRegistration use AsyncRequest and return at once. RegisterEntityAsync also sends
 * without waiting and reports back through its callback.
 */
using System;
using System.Collections.Generic;
using Dortarix.QuareVex.General.Remoting;
using Dortarix.Tools;

namespace Dortarix.QuareVex.General.Serialization.Proxys
{
    public class NotifierServiceProxy : Proxy<INotifierService>, INotifierService
    {
        /// <summary>
        /// The caller supplies the target component ID, and the first base argument is fixed at -1.
        /// </summary>
        public NotifierServiceProxy(int componentID)
            : base(-1, componentID)
        { }

        #region INotifierService Members

        public EntityID RegisterEntity(EntityID entityID, List<NotifierServiceEventHandlerContext> notifierServiceEventHandlerContextList)
        {
            return (EntityID)SyncRequest(System.Reflection.MethodBase.GetCurrentMethod().Name, entityID, notifierServiceEventHandlerContextList);
        }

        /// <summary>
        /// nameof is used instead of reflection because the remote operation must be named
        /// RegisterEntity, not RegisterEntityAsync. The null and true are passed through unchanged
        /// to the base's generic AsyncRequest.
        /// </summary>
        public void RegisterEntityAsync(AsyncCallback cb, EntityID entityID, List<NotifierServiceEventHandlerContext> notifierServiceEventHandlerContextList)
        {
            // The server registers through RegisterEntity; cb runs here once it has answered.
            AsyncRequest<INotifierService>(cb, null, true, nameof(RegisterEntity), entityID, notifierServiceEventHandlerContextList);
        }

        /// <summary>
        /// All three RegisterEntity overloads send the name RegisterEntity, so the argument order
        /// here must match the remote overload it is meant to reach.
        /// </summary>
        public EntityID RegisterEntity(EntityID entityID, TimeSpan regLifeTime, List<NotifierServiceEventHandlerContext> notifierServiceEventHandlerContextList)
        {
            return (EntityID)SyncRequest(System.Reflection.MethodBase.GetCurrentMethod().Name, entityID, regLifeTime, notifierServiceEventHandlerContextList);
        }

        public EntityID RegisterEntity(EntityID entityID, TimeSpan regLifeTime, List<NotifierServiceEventHandlerContext> notifierServiceEventHandlerContextList, Boolean receiveInOrderEvents)
        {
            return (EntityID)SyncRequest(System.Reflection.MethodBase.GetCurrentMethod().Name, entityID, regLifeTime, notifierServiceEventHandlerContextList, receiveInOrderEvents);
        }

        /// <summary>
        /// Returns without waiting for the server, so the entity may still be registered when this
        /// returns. Use UnRegisterEntitySynch when later steps depend on the removal.
        /// </summary>
        public void UnRegisterEntity(EntityID entityID)
        {
            AsyncRequest(System.Reflection.MethodBase.GetCurrentMethod().Name, entityID);
        }

        /// <summary>
        /// Sends the separate remote operation UnRegisterEntitySynch and blocks until it answers.
        /// The reply is discarded.
        /// </summary>
        public void UnRegisterEntitySynch(EntityID entityID)
        {
            SyncRequest(System.Reflection.MethodBase.GetCurrentMethod().Name, entityID);
        }

        public void SendNotification(NotifierServiceEventArgs eventArgs)
        {
            AsyncRequest(System.Reflection.MethodBase.GetCurrentMethod().Name, eventArgs);
        }

        public void TerminateSequencer(Sequencer sequencer)
        {
            AsyncRequest(System.Reflection.MethodBase.GetCurrentMethod().Name, sequencer);
        }

        public void KeepAliveRegistration(EntityID subscriber, TimeSpan extendedTime)
        {
            AsyncRequest(System.Reflection.MethodBase.GetCurrentMethod().Name, subscriber, extendedTime);
        }

        /// <summary>
        /// The reply is unboxed to bool, so a null or non-bool reply throws at the cast.
        /// </summary>
        public bool CheckRegistration(EntityID subscriber)
        {
            return (bool)SyncRequest(System.Reflection.MethodBase.GetCurrentMethod().Name, subscriber);
        }

        public void RefreshComponentLocation(IComponentLocationEventValue eventValue)
        {
            SyncRequest(System.Reflection.MethodBase.GetCurrentMethod().Name, eventValue);
        }
        #endregion
    }
}
