/*
 * Enumerations for shelf items: the operation applied and the reason an item was unshelved.
 */
using Dortarix.Tools;

namespace Dortarix.QuareVex.General.Shelf
{
    public enum ShelfItemOperationType
    {
        None = 0,
        ChangeShelf = 1,
        Enqueue = 2,
        UnShelve = 4,
        Move = 8
    }

    public enum UnshelveReason
    {
        /// <summary>
        /// NULL is -1, so an unassigned UnshelveReason reads as Automatic, not NULL.
        /// </summary>
        NULL = -1,
        Automatic = 0,
        Agent = 1,
        Supervisor = 2
    }
}
