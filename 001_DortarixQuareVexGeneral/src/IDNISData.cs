/*
 * Settable DNIS entry: an ID, the DNIS string, a motive and three flags for click-to-audio,
 * click-to-video and click-to-chat.
 */
using Dortarix.QuareVex.General.Serialization;

namespace Dortarix.QuareVex.General
{
    public interface IDNISData
    {
        int ID { get; set; }
        string DNIS { get; set; }
        string Motive { get; set; }
        bool ClickToAudio { get; set; }
        bool ClickToVideo { get; set; }
        bool ClickToChat { get; set; }
    }

}
