/*
 * Manages the throttling gates of one named instance. It keeps an instance-level gate set chained
 * to the system gate set, and a per-user gate set for each user, each chained to the instance set.
 * User policy assignments are loaded from the data layer reached through the owning throttling
 * manager. Each user's gate set is wrapped in a Lazy, so it is built once, on first use, even
 * under concurrent access. Requests ask for the instance front gate or their user's front gate. A
 * user without a gate either gets one from the default user policy or gets none, depending on the
 * manager's AutoAddUserGate setting.
 */
using System;
using System.Collections.Concurrent;
using System.Linq;
using System.Threading;
using Dortarix.QuareVex.General.Throttling.Data;
using Dortarix.Tools.Trace;

namespace Dortarix.QuareVex.General.Throttling
{
    public class InstanceThrottlingManager : IInstanceThrottlingManager
    {
        private String instanceName;
        private ThrottlingManager throttlingManager;
        private ThreadPool.IWorkDispatcher workDispatcher;
        private TraceClientBase.WriteAllDelegate writeAllDelegate = null;
        public GateSet InstanceGateSet { get; private set; }

        protected void WriteAll(Level level, params object[] toWrite)
        {
            if (writeAllDelegate != null) writeAllDelegate(level, "Instance:", this.instanceName, " - ", String.Concat(toWrite));
        }

        /// <summary>
        /// Maps a user id to its lazily built gate set; a Lazy that was never read holds no gate
        /// set yet.
        /// </summary>
        private ConcurrentDictionary<int, Lazy<GateSet>> userGates = new ConcurrentDictionary<int, Lazy<GateSet>>();
        /// <summary>
        /// Maps a user id to a policy id; LoadUserPolicies replaces this whole dictionary with what
        /// the data layer returns.
        /// </summary>
        private ConcurrentDictionary<int, int> userThrottlingPolicies = new ConcurrentDictionary<int, int>();

        public InstanceThrottlingManager(String instanceName, ThrottlingManager throttlingManager, IThrottlingPolicy policy, GateSet systemGate, IInstanceThrottlingManager oldInstanceThrottlingManager, TraceClientBase.WriteAllDelegate writeAllDelegate, ThreadPool.IWorkDispatcher workDispatcher)
        {
            this.instanceName = instanceName;
            this.throttlingManager = throttlingManager;
            this.writeAllDelegate = writeAllDelegate;
            this.workDispatcher = workDispatcher;
            // Passing the old manager's instance gate set lets the new instance gates take over
            // its queued requests and in-flight slot usage.
            this.InstanceGateSet = GateFactory.CreateGateSet(policy, systemGate, "INSTANCE:" + instanceName, oldInstanceThrottlingManager != null ? oldInstanceThrottlingManager.InstanceGateSet : null, writeAllDelegate, workDispatcher);
            LoadUserPolicies();
        }

        ~InstanceThrottlingManager()
        {
            Dispose(false);
        }

        public IThrottlingUserPoliciesDataLayer UserDataLayer
        {
            get { return throttlingManager.DataLayer.GetUserPolicies(instanceName); }
        }

        public void LoadUserPolicies()
        {
            userThrottlingPolicies = UserDataLayer.Load();

            foreach (var userPolicy in userThrottlingPolicies)
            {
                int userId = userPolicy.Key;
                int policyId = userPolicy.Value;

                AddOrUpdateUserGate(userId, policyId, false);
            }

            //Get Users withou specific gates
            foreach (var userId in userGates.Keys.Except(userThrottlingPolicies.Keys).ToArray())
            {
                // Users that already have a gate but no stored policy are rebuilt with policy id
                // -1 and not persisted; the ToArray snapshot keeps the key set fixed while gates
                // are updated.
                AddOrUpdateUserGate(userId, false);
            }
        }

        public void AddOrUpdateUserGate(int userId, bool persist)
        {
            AddOrUpdateUserGate(userId, -1, persist);
        }

        private GateSet CreateGateSet(IThrottlingPolicy policy, String name)
        {
            return GateFactory.CreateGateSet(policy, this.InstanceGateSet, name, null, this.writeAllDelegate, this.workDispatcher);
        }

        private static String GetUserGateName(IRequest request)
        {
            if (request == null) throw new ArgumentNullException("request");
            return GetUserGateName(request.Instance, request.UserId);
        }

        private static String GetUserGateName(String instanceName, int userId)
        {
            return "INSTANCE:" + instanceName + @"\" + "USER:" + userId;
        }

        public void AddOrUpdateUserGate(int userId, int policyId, bool persist)
        {
            // The policy is resolved once, before the dictionary update, so both the add and the
            // update branch build from it.
            var policy = this.throttlingManager.GetThrottlingPolicy(policyId, ThrottlingPolicyType.UserPolicy);
            String gateName = GetUserGateName(this.instanceName, userId);

            userGates.AddOrUpdate(userId,
                (key) =>
                {
                    // For a new user the gate set is built only when a request first reads Value.
                    return new Lazy<GateSet>(() => CreateGateSet(policy, gateName), LazyThreadSafetyMode.ExecutionAndPublication);
                }
                ,
                (key, oldValue) =>
                {
                    // For an existing user, the replacement Lazy builds the new set and then
                    // disposes the old one, which happens when the new Lazy is first read. Reading
                    // oldValue.Value builds the old set if it was never built. The new set gets no
                    // old gate set, so requests queued in the old user gates are not taken over.
                    Lazy<GateSet> newValue = new Lazy<GateSet>(() =>
                    {
                        GateSet newGateSet = CreateGateSet(policy, gateName);
                        oldValue.Value.Dispose();
                        return newGateSet;
                    }, LazyThreadSafetyMode.ExecutionAndPublication);
                    return newValue;
                }
                );

            // The write happens after the in-memory update, so a failing write still leaves the
            // new gate in place.
            if (persist) UserDataLayer.CreateOrUpdate(userId, policyId);
        }

        public IThrottlingGate GetFrontGate(IRequest request)
        {
            if (request == null) throw new ArgumentNullException("request");

            return InstanceGateSet.GetFrontGate(request.RequestType);
        }

        private GateSet GetUserGateSet(IRequest request)
        {
            if (request == null) throw new ArgumentNullException("request");

            if (this.throttlingManager.AutoAddUserGate)
            {
                // A fresh Lazy is made on every call, but GetOrAdd keeps only the stored one, so
                // at most one default-policy gate set is built per user even when requests race.
                var newLazy = new Lazy<GateSet>(() =>
                {
                    return CreateGateSet(this.throttlingManager.DefaultUserThrottlingPolicy, GetUserGateName(request));
                }, LazyThreadSafetyMode.ExecutionAndPublication);

                return userGates.GetOrAdd(request.UserId, newLazy).Value;
            }
            else
            {
                Lazy<GateSet> gateSetLazy;

                // Without auto-add, a user with no gate gets null, and GetUserFrontGate passes
                // that null on.
                if (userGates.TryGetValue(request.UserId, out gateSetLazy)) return gateSetLazy.Value;
                else return null;
            }
        }

        public IThrottlingGate GetUserFrontGate(IRequest request)
        {
            if (request == null) throw new ArgumentNullException("request");

            var userGateSet = GetUserGateSet(request);
            if (userGateSet != null) return userGateSet.GetFrontGate(request.RequestType);

            return null;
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
                this.InstanceGateSet.Dispose();

                foreach (var userGate in userGates.Values)
                {
                    // Lazies that were never read are skipped, so disposal does not build gate
                    // sets just to dispose them.
                    if (userGate.IsValueCreated)
                    {
                        userGate.Value.Dispose();
                    }
                }

                userGates.Clear();
            }
        }
    }
}
