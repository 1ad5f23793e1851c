/*
 * Forwards ISystemStateComponent calls to a component at an explicit IPEndPoint, with the first
 * base argument fixed at 1001. Every request passes true as its leading flag. Booting, shutdown
 * and the state query block; boot completion, boot error and the host name setter return without
 * waiting.
 */
using System.Collections;
using System.Net;

namespace Dortarix.QuareVex.General.Serialization.Proxys
{
    public class SystemStateComponentProxy : Proxy<ISystemStateComponent>, ISystemStateComponent
    {
        public SystemStateComponentProxy(int componentID, IPEndPoint ipEndPoint)
            : base(1001, componentID, ipEndPoint)
        {
        }

        #region ISystemStateComponent Members

        public void BootSystem(
            string DBSystemConnection,
            string hostingDomain,
            string b2bDomain,
            Hashtable componentList,
            bool firstBootOfComponent)
        {
            // Blocks until boot finishes remotely. The component list Hashtable is sent as a
            // single argument.
            SyncRequest<ISystemStateComponent>(true, System.Reflection.MethodBase.GetCurrentMethod().Name, DBSystemConnection, hostingDomain, b2bDomain, componentList, firstBootOfComponent);
        }

        public void BootSystemCompleted()
        {
            AsyncRequest<ISystemStateComponent>(true, System.Reflection.MethodBase.GetCurrentMethod().Name);
        }

        public void BootSystemError()
        {
            AsyncRequest<ISystemStateComponent>(true, System.Reflection.MethodBase.GetCurrentMethod().Name);
        }

        public bool ShutdownSystem()
        {
            return (bool)SyncRequest<ISystemStateComponent>(true, System.Reflection.MethodBase.GetCurrentMethod().Name);
        }

        public SystemState SystemState
        {
            get
            {
                // GetCurrentMethod inside a getter returns the accessor's name, so the remote
                // operation requested is get_SystemState, not SystemState.
                return (SystemState)SyncRequest<ISystemStateComponent>(true, System.Reflection.MethodBase.GetCurrentMethod().Name);
            }
        }

        public string HostName
        {
            set
            {
                // Likewise this sends set_HostName with the new value, and the property has no
                // getter.
                AsyncRequest<ISystemStateComponent>(true, System.Reflection.MethodBase.GetCurrentMethod().Name, value);
            }
        }
        #endregion
    }
}
