using System;
using System.Reflection;
using Dortarix.Tools;
using Dortarix.QuareVex.General.Remoting;

namespace Dortarix.QuareVex.General.Serialization.Proxys
{
	/// <summary>
	/// Proxy using for communications with the remote <c>TimerService</c> class running on the OneSystem component.
	/// </summary>
	public class TimerServiceProxy : Proxy<ITimerService>, ITimerService
	{
		/// <summary>
		/// Proxy constructor.
		/// </summary>
		public TimerServiceProxy() : base(-1, 1006) { }

		/// <summary>
		/// Call <c>ITimerSevice.SetTimer(RemoteCallBackHandler,object,int,int)</c> method.
		/// </summary>
		public int SetTimer(RemoteCallBackHandler callback, object state, int dueTime, int period)
		{ return (int)SyncRequest(MethodBase.GetCurrentMethod().Name, callback, state, dueTime, period); }

		/// <summary>
		/// Call <c>ITimerSevice.SetTimer(RemoteCallBackHandler,RemoteCallBackHandler,object,int,int)</c> method.
		/// </summary>
		public int SetTimer(RemoteCallBackHandler callback, RemoteCallBackHandler failoverCallback, object state, int dueTime, int period)
		{ return (int)SyncRequest(MethodBase.GetCurrentMethod().Name, callback, failoverCallback, state, dueTime, period); }

		/// <summary>
		/// Call <c>ITimerSevice.SetTimer(RemoteCallBackHandler,RemoteCallBackHandler,object,TimeSpan,TimeSpan)</c> method.
		/// </summary>
		public int SetTimer(RemoteCallBackHandler callback, RemoteCallBackHandler failoverCallback, object state, TimeSpan dueTime, TimeSpan period)
		{ return (int)SyncRequest(MethodBase.GetCurrentMethod().Name, callback, failoverCallback, state, dueTime, period); }

		/// <summary>
		/// Call <c>ITimerSevice.ChangeTimer(int,int,int)</c> method.
		/// </summary>
		public bool ChangeTimer(int timer, int dueTime, int period) { return (bool)SyncRequest(MethodBase.GetCurrentMethod().Name, timer, dueTime, period); }

		/// <summary>
		/// Call <c>ITimerSevice.ChangeTimer(int,TimeSpan,TimeSpan)</c> method.
		/// </summary>
		public bool ChangeTimer(int timer, TimeSpan dueTime, TimeSpan period) { return (bool)SyncRequest(MethodBase.GetCurrentMethod().Name, timer, dueTime, period); }
	}
}
