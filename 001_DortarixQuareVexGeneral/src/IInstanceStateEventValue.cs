/*
 * Instance state change: the new state and the instance name.
 */
namespace Dortarix.QuareVex.General
{
    public interface IInstanceStateEventValue : ICommonEventValue
    {
        InstanceState InstanceState { get; }
        string InstanceName { get; }
    }
}
