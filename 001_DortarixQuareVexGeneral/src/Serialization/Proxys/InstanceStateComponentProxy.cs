/*
 * Forwards instance lifecycle commands to a remote instance state component and uses the calling
 * member's name as the remote method name. Boot, suspend, shutdown and the state query wait for a
 * reply. Boot completion, boot error, forced shutdown and the host name setter are sent without
 * waiting.
 */
using System.Collections;
using System.Net;
using System.Reflection;

namespace Dortarix.QuareVex.General.Serialization.Proxys
{
	public class InstanceStateComponentProxy : Proxy<IInstanceStateComponent>, IInstanceStateComponent
	{
        #region Ctors

        public InstanceStateComponentProxy(int componentID, IPEndPoint ipEndPoint)
			: base(1001, componentID, ipEndPoint)
		{
		}

        #endregion

        #region IInstanceStateComponent Members

        public void BootInstance(IInstance instance, Hashtable componentList)
		{
			SyncRequest<IInstanceStateComponent>(true, MethodBase.GetCurrentMethod().Name, instance, componentList);
		}

		public void BootInstanceCompleted()
		{
			AsyncRequest<IInstanceStateComponent>(true, MethodBase.GetCurrentMethod().Name);
		}

		public void BootInstanceError()
		{
			AsyncRequest<IInstanceStateComponent>(true, MethodBase.GetCurrentMethod().Name);
		}

		/// <summary>
		/// timeout serves both as the request's wait limit and as the argument the remote side
		/// receives.
		/// </summary>
		public bool SuspendInstance(int timeout)
		{
			return (bool)SyncRequest<IInstanceStateComponent>(timeout, true, MethodBase.GetCurrentMethod().Name, timeout);
		}

		public bool ShutdownInstance()
		{
			return (bool)SyncRequest<IInstanceStateComponent>(true, MethodBase.GetCurrentMethod().Name);
		}

		public void ForceShutdownInstance()
		{
			AsyncRequest<IInstanceStateComponent>(true, MethodBase.GetCurrentMethod().Name);
		}

		/// <summary>
		/// As a getter, its remote method name is get_InstanceState; the reply is unboxed, so a
		/// null result throws.
		/// </summary>
		public InstanceState InstanceState
		{
			get
			{
				return (InstanceState)SyncRequest<IInstanceStateComponent>(true, MethodBase.GetCurrentMethod().Name);
			}
		}

		/// <summary>
		/// The remote name here is set_HostName, and the value is sent without waiting for a reply.
		/// </summary>
		public string HostName
		{
			set
			{
				AsyncRequest<IInstanceStateComponent>(true, MethodBase.GetCurrentMethod().Name, value);
			}
		}
        #endregion
	}
}
