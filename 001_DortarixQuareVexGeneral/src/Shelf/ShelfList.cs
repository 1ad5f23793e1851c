using System;

namespace Dortarix.QuareVex.General.Shelf
{
    /// <summary>
    /// One page of an agent's shelf, as the server returns it.
    /// </summary>
    [Serializable]
    public class ShelfList
    {
    }
}
