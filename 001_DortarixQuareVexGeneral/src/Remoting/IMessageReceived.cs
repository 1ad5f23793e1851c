/*
 * Receiver whose OnMessageReceived overloads take the same parameters as the notifier delegates
 * and as the LocalHandler and LocalStackedHandler delegates. Each overload can therefore be bound
 * to one of those delegates; the stacked forms also pass on the stack callback.
 */
using System;
using Dortarix.Tools;
using Dortarix.QuareVex.General;
using Dortarix.QuareVex.General.Remoting;

namespace Dortarix.QuareVex.General.Remoting
{
	public interface IMessageReceived
	{
		void OnMessageReceived(Object source, NotifierServiceEventArgs args);
		void OnMessageReceived(Object source, Object state, NotifierServiceEventArgs args, RemoteCallBackHandler stack);
		void OnMessageReceived(Object source, Object state, ICallBackResult result);
		void OnMessageReceived(Object source, Object state, ICallBackResult result, RemoteCallBackHandler stack);
	}

	public delegate void LocalHandler(Object source, Object state, ICallBackResult result);
	public delegate void LocalStackedHandler(Object source, Object state, ICallBackResult result, RemoteCallBackHandler stack);
}
