/*
 * Notification contract. An entity registers with a list of handler contexts, optionally with a
 * lifetime and in-order delivery, and SendNotification pushes event args out.
 * KeepAliveRegistration extends a registration by a TimeSpan and CheckRegistration tests one.
 * UnRegisterEntity and UnRegisterEntitySynch end a registration.
 */
using System;
using System.Collections.Generic;

using Dortarix.QuareVex.General;
using static Dortarix.QuareVex.General.Event;
using Dortarix.Tools;

namespace Dortarix.QuareVex.General
{
    public interface INotifierService
    {

        EntityID RegisterEntity(EntityID entityID,
            List<NotifierServiceEventHandlerContext> notifierServiceEventHandlerContextList);

        /// <summary>
        /// Returns void rather than an EntityID, so completion reaches the caller through the
        /// AsyncCallback.
        /// </summary>
        void RegisterEntityAsync(AsyncCallback cb, EntityID entityID
            , List<NotifierServiceEventHandlerContext> notifierServiceEventHandlerContextList);

        EntityID RegisterEntity(EntityID entityID, TimeSpan regLifeTime,
            List<NotifierServiceEventHandlerContext> notifierServiceEventHandlerContextList);

        EntityID RegisterEntity(EntityID entityID, TimeSpan regLifeTime,
            List<NotifierServiceEventHandlerContext> notifierServiceEventHandlerContextList,
            bool receiveInOrderEvents);

        void UnRegisterEntity(EntityID entityID);

        void UnRegisterEntitySynch(EntityID entityID);
        
        void SendNotification(NotifierServiceEventArgs eventArgs);

        void TerminateSequencer(Sequencer sequencer);

        void KeepAliveRegistration(EntityID subscriber, TimeSpan extendedTime);

        bool CheckRegistration(EntityID subscriber);

        void RefreshComponentLocation(IComponentLocationEventValue eventValue);
    }

}
