/*
 * Lifecycle control of an instance: boot with a component Hashtable, plus boot-completed and
 * boot-error calls; suspend with a timeout, shutdown or forced shutdown; the current state; and a
 * write-only host name.
 */
using System.Collections;

namespace Dortarix.QuareVex.General
{
    public interface IInstanceStateComponent
    {
        void BootInstance(IInstance instance, Hashtable componentList);
        void BootInstanceCompleted();
        void BootInstanceError();
        bool SuspendInstance(int timeout);
        bool ShutdownInstance();
        void ForceShutdownInstance();
        InstanceState InstanceState { get; }
        string HostName { set; }
    }
}
