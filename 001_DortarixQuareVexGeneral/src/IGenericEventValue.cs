/*
 * Event value whose only member of its own is an untyped object.
 */
namespace Dortarix.QuareVex.General
{
    public interface IGenericEventValue : ICommonEventValue
    {
        object Dummy { get; }
    }
}
