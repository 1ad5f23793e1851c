/*
 * Whether a Twitter item is a new tweet or a new direct message.
 */
namespace Dortarix.QuareVex.General
{
    public enum TwitterType
    {
        NewTweet = 0,
        NewDirectMessage = 1
    }
}
