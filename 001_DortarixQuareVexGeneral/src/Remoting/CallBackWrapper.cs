/*
 * Wraps a local handler as a OneSocket remote object and runs it when a callback arrives. Each
 * constructor stores only one of the two handler kinds. Callers must use the CallBackFunction
 * overload that matches the constructor they chose. With singleInvocation, Enter lets exactly one
 * call through and disposes the wrapper before the handler runs.
 */
using System.Threading;
using Dortarix.QuareVex.General.OneSocket;

namespace Dortarix.QuareVex.General.Remoting
{
    /// <summary>
    /// Makes a local callback reachable through OneSocket, as NotifierServiceEventWrapper does for
    /// notifier handlers. A single-invocation wrapper runs its handler once, then unregisters
    /// itself, so later calls find no object.
    /// </summary>
    public class CallBackWrapper : OneSocketRemoteObject
    {
        private readonly LocalHandler localHandler;

        private readonly LocalStackedHandler localStackedHandler;

        private readonly bool singleInvocation;

        /// <summary>
        /// 0 until the first call under singleInvocation, then 1. It is only changed through
        /// Interlocked.
        /// </summary>
        private int invoked;

        public CallBackWrapper(LocalHandler localHandler)
            : this(localHandler, false)
        {
        }

        public CallBackWrapper(LocalHandler localHandler, bool singleInvocation)
        {
            this.localHandler = localHandler;
            this.singleInvocation = singleInvocation;
        }

        public CallBackWrapper(LocalStackedHandler localHandler)
            : this(localHandler, false)
        {
        }

        public CallBackWrapper(LocalStackedHandler localHandler, bool singleInvocation)
        {
            this.localStackedHandler = localHandler;
            this.singleInvocation = singleInvocation;
        }

        public void CallBackFunction(object source, object state, ICallBackResult result)
        {
            if (Enter())
            {
                localHandler(source, state, result);
            }
        }

        public void CallBackFunction(object source, object state, ICallBackResult result, RemoteCallBackHandler stack)
        {
            if (Enter())
            {
                localStackedHandler(source, state, result, stack);
            }
        }

        private bool Enter()
        {
            if (!singleInvocation)
            {
                return true;
            }
            // Exchange sets the flag and returns the old value in one atomic step. Of two racing
            // calls, only the one that saw 0 proceeds.
            if (Interlocked.Exchange(ref invoked, 1) == 1)
            {
                return false;
            }
            // Disposing first means the wrapper is released even if the handler then throws.
            Dispose();
            return true;
        }
    }
}
