/*
 * Agent script validation mode, numbered 840 to 842: off, automatic or popup.
 */
namespace Dortarix.QuareVex.General
{
    public enum ValidateAgentScript
    {
        Off = 840,
        Automatic = 841,
        Popup = 842
    }
}
