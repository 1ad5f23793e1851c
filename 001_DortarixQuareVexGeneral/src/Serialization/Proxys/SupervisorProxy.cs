/*
 * Represents a supervisor as a serializable proxy that keeps only its ID and component ID in the
 * Proxy base and turns readiness changes and queries into named requests. The event context is the
 * one value built locally, from the ID alone.
 */
using System;
using Dortarix.QuareVex.General;
using System.Runtime.Serialization;
using Dortarix.QuareVex.General.Stateless;
using System.Reflection;
using Dortarix.QuareVex.General.Remoting;

namespace Dortarix.QuareVex.General.Serialization.Proxys 
{
    [Serializable]
    public class SupervisorProxy : Proxy<ISupervisorStateless>, ISupervisor
    {
        /// <summary>
        /// Example: ID 42 gives "Supervisor_42"; being static, it lets a caller build the context
        /// string without a proxy.
        /// </summary>
        public static string GetSupervisorEventContext(int supervisorID)
        {
            return "Supervisor_" + supervisorID.ToString(); ;
        }

         #region Constructors
        public SupervisorProxy(int ID, int componentID)
            :base(ID, componentID)
        {
            
        }
        #endregion

        #region Serialization operations

        protected SupervisorProxy(SerializationInfo info, StreamingContext context)
            :base(info, context)
        {
        }
        #endregion

        public int SupervisorID { get { return ID; } }

        public void SetReadyForHelp(RemoteCallBackHandler cb, object state)
        {
            // The request name comes from the running method's name, here "SetReadyForHelp".
            AsyncRequest(MethodInfo.GetCurrentMethod().Name, ID, cb, state);
        }
        public void SetNotReadyForHelp(RemoteCallBackHandler cb, object state)
        {
            AsyncRequest(MethodInfo.GetCurrentMethod().Name, ID, cb, state);
        }

        /// <summary>
        /// Return the event context of the supervisor
        /// </summary>
        public string SupervisorEventContext
        {
            get { return GetSupervisorEventContext(ID); }
        }

        public SupervisorReadiness ReadinessState
        {
            get
            {
                // Not cached: each read sends a new GetReadinessState request.
                return (SupervisorReadiness)SyncRequest("GetReadinessState", ID);
            }
        }
    }
}
