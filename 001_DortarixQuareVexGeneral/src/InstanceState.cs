/*
 * Instance lifecycle states, numbered consecutively from 10000 to 10008.
 */
namespace Dortarix.QuareVex.General
{
    public enum InstanceState
    {
        Idle = 10000,
        Running = 10001,
        Suspending = 10002,
        Suspended = 10003,
        Booting = 10004,
        Booted = 10005,
        BootError = 10006,
        ForceShutdown = 10007,
        Unknown = 10008
    }
}
