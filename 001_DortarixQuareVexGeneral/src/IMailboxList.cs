/*
 * Read-only indexed list of IMailbox values with a Count; it cannot be enumerated.
 */
namespace Dortarix.QuareVex.General
{
    public interface IMailboxList
    {
        int Count { get;}
        IMailbox this[int index] { get; }
    }

}
