using System;

namespace Dortarix.QuareVex.General
{
    /// <summary>
    /// Values of ICall.Shelve, handed on to the server as given.
    /// </summary>
    [Serializable]
    public class ShelveParameters
    {
    }
}
