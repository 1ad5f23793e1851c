/*
 * Runs a delegate on a thread-pool thread without waiting for it: FireAndForget packs the delegate
 * and its arguments into a holder, and DoWork unpacks and invokes them, logging any exception
 * instead of letting it escape.
 */
using System;
using System.Diagnostics;
using System.Runtime.Remoting;
using System.Threading;

namespace Dortarix.Tools.Remoting
{
    public class AsyncHelper
	{
        public static void FireAndForget(Delegate d, params object[] args)
        {
            ThreadPool.QueueUserWorkItem(new WaitCallback(DoWork),
                                         new AsyncHelperArgs { Method = d,
                                             Arguments = args });
        }

        private static void DoWork(object args)
        {
            try
            {
                var queueArgs = args as AsyncHelperArgs;
                // Delegate exceptions arrive wrapped in TargetInvocationException, so the log
                // keeps the inner error text.
                queueArgs.Method.DynamicInvoke(queueArgs.Arguments);
            }
            catch (Exception e)
            {
                EventViewer.WriteEntry("RemotingHelper", e.ToString(), EventLogEntryType.Error);
            }
        }

        private class AsyncHelperArgs
        {
            public Delegate Method { get; set; }
            public object[] Arguments { get; set; }
        }
	}
}
