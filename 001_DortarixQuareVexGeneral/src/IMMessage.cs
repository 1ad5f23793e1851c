/*
 * Serializable record of one instant message: timestamp, integer sender and recipient with display
 * strings, text, and each side's interaction leg.
 */
using System;

namespace Dortarix.QuareVex.General
{
    [Serializable]
    public class IMMessage
    {
        public DateTime OperationDate { get; set; }
        public int From { get; set;}
        public string FromDisplay { get; set;}
        public int To { get; set;}
        public string ToDisplay { get; set; }
        public string Message { get; set; }
        public int InteractionLegFrom { get; set; }
        public int InteractionLegTo { get; set; }
    }
}
