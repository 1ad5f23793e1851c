/*
 * System lifecycle states and boot or shutdown operations, plus the contract a component
 * implements to boot, report boot completion or error, shut down and expose its state.
 */
using System.Collections;

namespace Dortarix.QuareVex.General
{
    public enum SystemState
    {
        /// <summary>
        /// These use the same numbers as InstanceState for Idle through BootError, and skip 10002
        /// and 10003, which InstanceState uses for Suspending and Suspended.
        /// </summary>
        Idle = 10000,
        Running = 10001,
        Booting = 10004,
        Booted = 10005,
        BootError = 10006,
        ShuttingDown = 10007
    }

    public enum SystemOperation
    {
        Boot = 0,
        ShutDown = 1
    }

    public interface ISystemStateComponent
    {
        void BootSystem(string dbSystemConnection, string hostingDomain, string b2bDomain, Hashtable componentList, bool firstBootOfComponent);
        void BootSystemCompleted();
        void BootSystemError();
        bool ShutdownSystem();
        SystemState SystemState { get;}
        string HostName { set; }
    }
}
