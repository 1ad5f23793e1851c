/*
 * Runs queued Action delegates on a thread pool: each element taken from the base queue is
 * processed by invoking it, while thread counts, idle timing and growth steps are handled by the
 * base class.
 */
using System;
using System.Collections.Concurrent;
using Dortarix.Tools.Trace;

namespace Dortarix.Tools.SystemThreadPool
{
    public class GenericActionThreadPool : SystemThreadPoolQueue<Action>
    {
        public GenericActionThreadPool(string name, TraceClientBase trace,
            int minThreads, int maxIdleTime, int minIdleThreads, int maxThreads, int minIdleTimeWindow, int threadsStep) :
            base(name, trace, minThreads, maxIdleTime, minIdleThreads, maxThreads, minIdleTimeWindow, threadsStep)
        {
            Init();
        }

        protected override void ProcessElement(Action element)
        {
            element();
        }
    }
}
