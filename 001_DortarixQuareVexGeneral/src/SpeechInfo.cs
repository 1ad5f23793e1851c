using System;

namespace Dortarix.QuareVex.General
{
    /// <summary>
    /// What a parked call is to speak, handed on to the server as given.
    /// </summary>
    [Serializable]
    public class SpeechInfo
    {
    }
}
