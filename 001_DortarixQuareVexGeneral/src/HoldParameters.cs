using System;

namespace Dortarix.QuareVex.General
{
    /// <summary>
    /// Values of ICall.Hold: the media played to the held party.
    /// </summary>
    [Serializable]
    public class HoldParameters
    {
        public string AudioFile { get; set; }
        public string VideoFile { get; set; }
    }
}
