/*
 * Timer contract: SetTimer registers a callback with its state, a due time and a period,
 * optionally with a failover callback, and returns an int, while ChangeTimer takes an int timer
 * and new times.
 */
using System;

using Dortarix.QuareVex.General.Remoting;

namespace Dortarix.QuareVex.General
{
	public interface ITimerService
	{
		// Callback Timer
		int SetTimer(RemoteCallBackHandler callback, object state, int dueTime, int period);
		int SetTimer(RemoteCallBackHandler callback, 
			RemoteCallBackHandler failoverCallback, 
			object state, 
			int dueTime,
			int period);	

		/// <summary>
		/// This overload and the second ChangeTimer take the due time and period as TimeSpan values
		/// rather than int counts.
		/// </summary>
		int SetTimer(RemoteCallBackHandler callback, 
			RemoteCallBackHandler failoverCallback, 
			object state, 
			TimeSpan dueTime,
			TimeSpan period);	

		bool ChangeTimer(int timer, int dueTime, int period);
		bool ChangeTimer(int timer, TimeSpan dueTime, TimeSpan period);
	}
}
