using System;

namespace Dortarix.QuareVex.General.Shelf
{
    /// <summary>
    /// Where and how a session is shelved, handed on to the server as given.
    /// </summary>
    [Serializable]
    public class ShelfInfo
    {
    }
}
