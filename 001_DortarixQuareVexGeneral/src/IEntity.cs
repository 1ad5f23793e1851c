/*
 * A registrable entity with an identity (a long ID, name, subscriber type and EntityID). It
 * supports ping and log retrieval or upload on behalf of another entity. It can register with an
 * INotifierService, with an optional timeout, and subscribe handlers by event type with an
 * optional context.
 */
using System;
using Dortarix.QuareVex.General.Remoting;

namespace Dortarix.QuareVex.General
{
    public interface IEntity
    {
        long GetID();
        string GetName();
        SubscriberType GetSubscriberType();

        EntityID GetEntityID();
        void Ping(IEntity agentEntity);

        LogFile[] GetLogs(IEntity agentEntity);
        void UploadLogs(IEntity agentEntity, LogFile[] logs, RemoteCallBackHandler cb);

        void RegisterEntity(INotifierService notifierService);
        void RegisterEntity(INotifierService notifierService, TimeSpan regTimeOut);
        /// <summary>
        /// asynch defaults to true. The default is compiled into each caller, so changing it here
        /// leaves already-built callers unchanged.
        /// </summary>
        void UnregisterEntity(INotifierService notifierService, bool asynch = true);
        void AddNotifierServiceEventHandler(RemoteCallBackHandler cbh, int eventType, string eventContext);
        void AddNotifierServiceEventHandler(RemoteCallBackHandler cbh, int eventType);
    }
}
