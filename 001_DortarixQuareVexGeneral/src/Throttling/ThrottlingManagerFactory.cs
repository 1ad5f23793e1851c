/*
 * Builds the throttling managers behind their interfaces, passing every argument unchanged to the
 * ThrottlingManager and InstanceThrottlingManager constructors with no checks of its own.
 */
using Dortarix.QuareVex.General.Storage.Location;
using Dortarix.QuareVex.General.ThreadPool;

namespace Dortarix.QuareVex.General.Throttling
{
    public static class ThrottlingManagerFactory
    {
        public static IThrottlingManager Create(ILocationStorage locationStorage, IWorkDispatcher workDispatcher)
        {
            return new ThrottlingManager(locationStorage, workDispatcher);
        }

        /// <summary>
        /// Needs the concrete ThrottlingManager, not its interface; the previous instance manager,
        /// if any, goes unchanged to the new manager's constructor.
        /// </summary>
        public static IInstanceThrottlingManager CreateInstanceManager(string instanceName, ThrottlingManager throttlingManager, IThrottlingPolicy policy, GateSet systemGate, IInstanceThrottlingManager oldInstanceThrottlingManager, Tools.Trace.TraceClientBase.WriteAllDelegate writeAllDelegate, IWorkDispatcher workDispatcher)
        {
            return new InstanceThrottlingManager(instanceName, throttlingManager, policy, systemGate, oldInstanceThrottlingManager, writeAllDelegate, workDispatcher);
        }
    }
}
