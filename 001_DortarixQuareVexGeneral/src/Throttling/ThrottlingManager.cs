/*
 * Routes each incoming request to a throttling gate, trying the user level first, then the
 * instance level, then the system level, and runs the request directly when none applies. Policies
 * are loaded eagerly from a data layer into an id-keyed cache, with one default id per policy
 * type. The system gate set is rebuilt from that cache first, and the per-instance managers after
 * it. Instance managers are stored as lazy values, so a manager is built on first use, and a
 * replacement is built from its predecessor before the predecessor is disposed. Change
 * notifications from the data layer are merged into one flag set and processed together after a
 * one-shot timer delay.
 */
using Dortarix.QuareVex.General.Storage.Location;
using Dortarix.QuareVex.General.Throttling.Data;
using Dortarix.QuareVex.General.ThreadPool;
using Dortarix.Tools.Trace;
using System;
using System.Collections.Concurrent;
using System.Linq;
using System.Text;
using System.Threading;

namespace Dortarix.QuareVex.General.Throttling
{
    public class ThrottlingManager : IDisposable, IThrottlingManager
    {
        internal Data.IThrottlingDataLayer DataLayer { get; private set; }
        internal IWorkDispatcher WorkDispatcher { get; private set; }
        /// <summary>
        /// When true, looking up an unknown instance creates a manager with the default instance
        /// policy; when false, the lookup returns null.
        /// </summary>
        public bool AutoAddInstanceGate { get; set; }
        public bool AutoAddUserGate { get; set; }

        private GateSet _systemGate;
        private GateSet SystemGate
        {
            get => _systemGate;
            // Swaps atomically and disposes the previous gate set, which is released only after
            // its replacement has been assigned.
            set => Interlocked.Exchange(ref _systemGate, value)?.Dispose();
        }

        /// <summary>
        /// Static, so every manager instance shares one sink; the static constructor points it at
        /// WriteAllDefault.
        /// </summary>
        private static TraceClientBase.WriteAllDelegate writeAllDelegate;
        public static TraceClientBase.WriteAllDelegate WriteAllDelegate
        {
            get => writeAllDelegate;
            set => writeAllDelegate = value;
        }

        public static void WriteAll(Level level, params object[] toWrite)
        {
            WriteAllDelegate?.Invoke(level, toWrite);
        }

        public static void WriteAllDefault(Level level, params object[] toWrite)
        {
            if (toWrite == null)
                return;

            // The level name is padded to 15 characters and the items are appended with no
            // separator; for example, Verbose1 becomes "Verbose1" followed by seven spaces.
            var builder = new StringBuilder(level.ToString().PadRight(15));
            foreach (var item in toWrite)
                builder.Append(item);
        }

        static ThrottlingManager()
        {
            WriteAllDelegate = WriteAllDefault;
        }

        /// <summary>
        /// Maps policy id to policy; LoadPolicies adds or replaces entries but does not remove any.
        /// </summary>
        private ConcurrentDictionary<int, IThrottlingPolicy> throttlingPolicies = new ConcurrentDictionary<int, IThrottlingPolicy>();
        /// <summary>
        /// Maps instance name to policy id; each LoadInstancePolicies replaces the whole
        /// dictionary.
        /// </summary>
        private ConcurrentDictionary<string, int> instanceThrottlingPolicies = new ConcurrentDictionary<string, int>();
        /// <summary>
        /// Maps each policy type to the id of the policy flagged as its default; if a load contains
        /// a later default of the same type, it wins.
        /// </summary>
        private ConcurrentDictionary<ThrottlingPolicyType, int> defaultThrottlingPolicies = new ConcurrentDictionary<ThrottlingPolicyType, int>();
        /// <summary>
        /// Lazy wrappers let racing GetOrAdd or AddOrUpdate calls build at most one manager per
        /// stored entry, because discarded lazies are never evaluated.
        /// </summary>
        private ConcurrentDictionary<string, Lazy<IInstanceThrottlingManager>> instanceGates = new ConcurrentDictionary<string, Lazy<IInstanceThrottlingManager>>();

        public ThrottlingManager(ILocationStorage locationStorage, IWorkDispatcher workDispatcher)
        {
            if (locationStorage == null)
                throw new ArgumentNullException(nameof(locationStorage));

            if (workDispatcher == null)
                throw new ArgumentNullException(nameof(workDispatcher));

            WriteAll(Level.Verbose1, "Create Throttling Manager");

            AutoAddInstanceGate = true;
            AutoAddUserGate = true;
            WorkDispatcher = workDispatcher;
            // The data layer must exist before LoadPolicies reads from it, and the change event is
            // subscribed only after the first load.
            DataLayer = Data.ThrottlingDataLayerFactory.Create(locationStorage.DBSystemConnection, WriteAllDelegate);
            LoadPolicies();
            DataLayer.OnDataChanged += OnDataChanged;
        }

        public void Dispose()
        {
            Dispose(disposing: true);
            GC.SuppressFinalize(this);
        }

        protected virtual void Dispose(bool disposing)
        {
            if (disposing)
            {
                // Only lazies whose value has been created are disposed, so shutdown does not
                // build a manager just to dispose it.
                SystemGate.Dispose();
                foreach (var instanceGate in instanceGates.Values)
                {
                    if (instanceGate.IsValueCreated)
                        instanceGate.Value.Dispose();
                }
                instanceGates.Clear();

                // The timer is stopped before disposal so that a pending delayed reload does not
                // run afterwards.
                dataChangedTimer?.Change(Timeout.Infinite, Timeout.Infinite);
                dataChangedTimer?.Dispose();
            }
        }

        Data.DataSources dataChanged;
        private Timer dataChangedTimer;
        private void OnDataChanged(object sender, DataChangeEventArgs e)
        {
            WriteAll(Level.Verbose1, ">> ThrottlingManager::OnDataChanged Source:", e.Source);

            // Flags are OR-ed together, so notifications that arrive within the delay merge; for
            // example, Policy followed by UserPolicies yields both flags.
            dataChanged |= e.Source;

            // A timer starts only when none is pending and the delay is positive; with a delay of
            // zero or less, flags accumulate without being processed here.
            if (dataChangedTimer == null && DataLayer.DataChangeDelay > 0)
            {
                WriteAll(Level.Verbose1, ">> ThrottlingManager::OnDataChanged SetTimer:", DataLayer.DataChangeDelay);
                dataChangedTimer = new Timer(DataChangedTimerCallback, null, DataLayer.DataChangeDelay, Timeout.Infinite);
            }
        }

        private void DataChangedTimerCallback(object state)
        {
            try
            {
                // Clearing the field lets the next notification start a fresh timer; the flags are
                // read and reset before processing, so changes arriving mid-reload are kept for
                // the next run.
                var timer = Interlocked.Exchange(ref dataChangedTimer, null);
                timer?.Change(Timeout.Infinite, Timeout.Infinite);
                timer?.Dispose();

                var changeSource = dataChanged;
                dataChanged = Data.DataSources.None;

                ProcessDataChange(changeSource);
            }
            catch (Exception ex)
            {
                // Exceptions are logged at Error and swallowed, because an unhandled exception in
                // a thread-pool timer callback would end the process.
                WriteAll(Level.Error, "ThrottlingManager::DataChangedTimerCallback Ex:", ex.ToString());
            }
        }

        private void ProcessDataChange(DataSources? source)
        {
            if (source == null)
                return;

            WriteAll(Level.Verbose1, ">> ThrottlingManager::ProcessDataChanged + Source:", source.Value);

            // Only the first matching flag is handled. Policy also covers instance policies, since
            // LoadPolicies ends in LoadInstancePolicies; for example, Policy|UserPolicies runs
            // only LoadPolicies.
            if (source.Value.HasFlag(Data.DataSources.Policy))
            {
                LoadPolicies();
                return;
            }

            if (source.Value.HasFlag(Data.DataSources.InstancePolicies))
            {
                LoadInstancePolicies();
                return;
            }

            if (source.Value.HasFlag(Data.DataSources.UserPolicies))
            {
                // Reading Value forces creation of any manager not yet built, so each of them
                // reloads its user policies.
                foreach (var instanceGate in instanceGates.Values)
                    instanceGate.Value.LoadUserPolicies();

                return;
            }
        }

        internal IThrottlingPolicy GetThrottlingPolicy(int id, ThrottlingPolicyType type)
        {
            // An id of -1 means the default policy for the given type. If no default is
            // registered, TryGetValue sets id to 0, so the lookup continues with id 0 and returns
            // null if no such policy exists.
            if (id == -1)
                defaultThrottlingPolicies.TryGetValue(type, out id);

            throttlingPolicies.TryGetValue(id, out IThrottlingPolicy policy);
            return policy;
        }

        private IThrottlingPolicy SystemThrottlingPolicy => GetThrottlingPolicy(-1, ThrottlingPolicyType.SystemPolicy);
        private IThrottlingPolicy DefaultInstanceThrottlingPolicy => GetThrottlingPolicy(-1, ThrottlingPolicyType.InstancePolicy);
        internal IThrottlingPolicy DefaultUserThrottlingPolicy => GetThrottlingPolicy(-1, ThrottlingPolicyType.UserPolicy);

        private void LoadPolicies()
        {
            WriteAll(Level.Verbose1, ">> ThrottlingManager::LoadPolicies");

            //eager load all policies
            foreach (var policy in DataLayer.EagerLoad())
            {
                //check if the policy is a typed-default
                if (policy.IsDefault)
                {
                    defaultThrottlingPolicies.AddOrUpdate(policy.PolicyType, pt => policy.Id, (pt, id) => policy.Id);
                }

                throttlingPolicies.AddOrUpdate(key: policy.Id, addValue: policy, updateValueFactory: (key, oldValue) => policy);
            }

            // Runs after the cache is filled, so the system gate and then the instance gates see
            // the newly loaded policies.
            LoadSystemPolicy();
        }

        private void LoadInstancePolicies()
        {
            instanceThrottlingPolicies = DataLayer.InstancePolicies.Load();
            foreach (var instanceTP in instanceThrottlingPolicies)
            {
                var instanceName = instanceTP.Key;
                var policyId = instanceTP.Value;

                AddOrUpdateInstanceGate(instanceName, policyId, false);
            }

            // Instances that have a gate but no stored policy are reset to the default instance
            // policy (id -1), without persisting the change.
            foreach (var instanceName in instanceGates.Keys.Except(instanceThrottlingPolicies.Keys))
            {
                AddOrUpdateInstanceGate(instanceName, false);
            }
        }

        private void LoadSystemPolicy()
        {
            // The current gate set is passed to the factory as the previous one before the setter
            // replaces and disposes it.
            SystemGate = GateFactory.CreateGateSet(SystemThrottlingPolicy, null, "SYSTEM", SystemGate, WriteAllDelegate, WorkDispatcher);
            LoadInstancePolicies();
        }

        //Throttle Gate Interaction
        private IInstanceThrottlingManager CreateInstanceManager(string instanceName, IThrottlingPolicy policy, IInstanceThrottlingManager oldManager = null)
        {
            return ThrottlingManagerFactory.CreateInstanceManager(instanceName, this, policy, SystemGate, oldManager, WriteAllDelegate, WorkDispatcher);
        }

        public void AddOrUpdateInstanceGate(string instanceName, bool persist)
        {
            AddOrUpdateInstanceGate(instanceName, -1, persist);
        }

        public void AddOrUpdateInstanceGate(string instanceName, int policyId, bool persist)
        {
            // The policy is resolved now, not inside the lazy; an id of -1 gives the default, and
            // an unknown id passes a null policy on.
            var policy = GetThrottlingPolicy(policyId, ThrottlingPolicyType.InstancePolicy);
            instanceGates.AddOrUpdate(instanceName,
                                        new Lazy<IInstanceThrottlingManager>(() => CreateInstanceManager(instanceName, policy), LazyThreadSafetyMode.ExecutionAndPublication),
                                        (key, oldValue) => new Lazy<IInstanceThrottlingManager>(() =>
                                        {
                                            // Evaluating the old lazy (creating its manager if
                                            // needed), building from it and disposing it all
                                            // happen on first access to the new entry, not during
                                            // this call.
                                            var manager = CreateInstanceManager(instanceName, policy, oldManager: oldValue.Value);
                                            oldValue.Value.Dispose();

                                            return manager;
                                        }, LazyThreadSafetyMode.ExecutionAndPublication));

            // The raw policyId is stored, so -1 is persisted as given.
            if (persist)
                DataLayer.InstancePolicies.CreateOrUpdate(instanceName, policyId);
        }

        public void AddUserGate(string instanceName, int userId, bool persist)
        {
            AddUserGate(instanceName, userId, -1, persist);
        }

        public void AddUserGate(string instanceName, int userId, int policyId, bool persist)
        {
            var instanceManager = GetInstanceManager(instanceName);
            // Reached only when auto-add is off and the instance is unknown, since auto-add always
            // returns a manager.
            if (instanceManager == null)
                throw new ArgumentException("Instance <" + instanceName + "> not found!");

            instanceManager.AddOrUpdateUserGate(userId, policyId, persist);
        }

        private IThrottlingGate GetUserGate(IRequest request)
        {
            var instanceManager = GetInstanceManager(request);
            return instanceManager?.GetUserFrontGate(request);
        }

        private IThrottlingGate GetInstanceGate(IRequest request)
        {
            var instanceManager = GetInstanceManager(request.Instance);
            return instanceManager?.GetFrontGate(request);
        }

        private IInstanceThrottlingManager GetInstanceManager(IRequest request)
        {
            if (request == null)
                throw new ArgumentNullException(nameof(request));

            return GetInstanceManager(request.Instance);
        }

        private IInstanceThrottlingManager GetInstanceManager(string instanceName)
        {
            if (AutoAddInstanceGate)
            {
                // GetOrAdd may build a lazy that is then discarded under a race, but only the
                // stored lazy is ever evaluated.
                return instanceGates.GetOrAdd(instanceName,
                                                new Lazy<IInstanceThrottlingManager>(() => CreateInstanceManager(instanceName, DefaultInstanceThrottlingPolicy))).Value;
            }

            return instanceGates.TryGetValue(instanceName, out var manager) ? manager.Value : null;
        }

        private IThrottlingGate GetSystemGate(IRequest request)
        {
            return SystemGate.GetFrontGate(request.RequestType);
        }

        private IThrottlingGate GetFrontGate(IRequest request)
        {
            //User gate
            var gate = GetUserGate(request);
            if (gate != null)
                return gate;

            //Instance gate
            gate = GetInstanceGate(request);
            if (gate != null)
                return gate;

            //System gate
            gate = GetSystemGate(request);
            if (gate != null)
                return gate;

            return null;
        }

        public bool Enqueue(IRequest request)
        {
            if (request == null)
                throw new ArgumentNullException(nameof(request));

            var frontGate = GetFrontGate(request);
            if (frontGate != null)
                return frontGate.Enqueue(request);

            //no gate to send the request, its going to be executed immediately
            request.Execute();
            return true;
        }
    }
}
