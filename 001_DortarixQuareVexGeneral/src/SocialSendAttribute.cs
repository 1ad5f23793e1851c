/*
 * Attribute of a social send, numbered consecutively from 6350 to 6354.
 */
namespace Dortarix.QuareVex.General
{
    public enum SocialSendAttribute
    {
        Receive = 6350,
        Operation = 6351,
        Done = 6352,
        Cancel = 6353,
        Reject = 6354
    }
}
