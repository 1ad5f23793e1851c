/*
 * Operations that can be requested on an instance, numbered from zero.
 */
namespace Dortarix.QuareVex.General
{
    public enum InstanceOperation
    {
        Boot,
        Suspend,
        ForceSuspend,
        Delete
    }
}
