using System;

namespace Dortarix.QuareVex.General.OneSocket
{
    /// <summary>
    /// Remote object that can be invoked through OneSocket.
    /// </summary>
    public abstract class OneSocketRemoteObject : IDisposable
    {
        /// <summary>
        /// Guid of the object
        /// </summary>
        public String ObjectID { get; private set; }
        /// <summary>
        /// Constructor, automatically registers object to OneSocketListener
        /// </summary>
        public OneSocketRemoteObject()
        {
            // The ID exists before registration, so the listener can key the object by it as soon
            // as it is registered.
            this.ObjectID = Guid.NewGuid().ToString();
            OneSocket.RegisterRemoteObject(this);
        }

        /// <summary>
        /// Automatically unregisters object from OneSocketListener
        /// </summary>
        public virtual void Dispose()
        {
            // Without this call the static listener keeps a reference to the object, so it stays
            // reachable remotely after disposal.
            OneSocket.UnregisterRemoteObject(this);
        }
    }
}
