/*
 * Holds one double gate per request type listed in a throttling policy, kept in a concurrent
 * dictionary keyed by request type. The constructor links each new gate to the gate for the same
 * request type in the next gate set, so gate sets form a chain. It also passes the matching gate
 * of an older set, so the new gate can take over that gate's work. Lookups return null for request
 * types the policy does not configure, and disposal disposes every held gate and empties the set.
 */
using System;
using System.Collections.Concurrent;
using System.Diagnostics.CodeAnalysis;

namespace Dortarix.QuareVex.General.Throttling
{
    public class GateSet : IGateSet
    {
        private ConcurrentDictionary<RequestType, IDoubleGate> gatesByRequestType = new ConcurrentDictionary<RequestType, IDoubleGate>();

        [SuppressMessage("Microsoft.Reliability", "CA2000:Dispose objects before losing scope")]
        public GateSet(IThrottlingPolicy policy, GateSet nextGateSet, String name, GateSet oldGateSet, Dortarix.Tools.Trace.TraceClientBase.WriteAllDelegate writeAllDelegate, ThreadPool.IWorkDispatcher workDispatcher)
        {
            if (policy == null) throw new ArgumentNullException("policy");

            foreach (var throttlingConfigurationKV in policy.ConfigurationList)
            {
                var requestType = throttlingConfigurationKV.Key;

                // If there is no next set, or that set has no gate for this type, the new gate
                // ends the chain.
                var nextGate = nextGateSet != null ? nextGateSet.GetGate(requestType) : null;
                var newGate = GateFactory.CreateDoubleGate(throttlingConfigurationKV.Value, nextGate, name + @"\" + "REQUEST:" + requestType, (oldGateSet != null ? oldGateSet.GetGate(requestType) : null), writeAllDelegate, workDispatcher);

                // If the type is already present, the newly built gate is disposed so that only
                // the first one stays.
                if (!gatesByRequestType.TryAdd(requestType, newGate))
                {
                    newGate.Dispose();
                }
            }
        }

        /// <summary>
        /// The finalizer passes false, so held gates are left alone; only an explicit Dispose
        /// releases them.
        /// </summary>
        ~GateSet()
        {
            Dispose(false);
        }

        public IDoubleGate GetGate(RequestType requestType)
        {
            IDoubleGate doubleGate = null;
            gatesByRequestType.TryGetValue(requestType, out doubleGate);
            return doubleGate;
        }

        public IThrottlingGate GetFrontGate(RequestType requestType)
        {
            IDoubleGate doubleGate = GetGate(requestType);
            if (doubleGate != null) return doubleGate.FrontGate;
            else return null;
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        protected virtual void Dispose(bool disposing)
        {
            if (disposing)
            {
                foreach (var throttlingGate in gatesByRequestType.Values)
                {
                    throttlingGate.Dispose();
                }

                gatesByRequestType.Clear();
            }
        }
    }
}
