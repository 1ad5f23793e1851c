using System;

namespace Dortarix.QuareVex.General.Shelf
{
    /// <summary>
    /// Narrows a shelf list, as QueueFilter does for the queue.
    /// </summary>
    [Serializable]
    public class ShelfFilter
    {
    }
}
