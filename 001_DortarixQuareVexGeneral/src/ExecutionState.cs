/*
 * Execution states, implicitly numbered Running 0 through Initializing 2.
 */
namespace Dortarix.QuareVex.General
{
    public enum ExecutionState
    {
        Running,
        Stopped,
        Initializing
    }
}
