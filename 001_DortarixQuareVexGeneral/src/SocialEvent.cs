/*
 * Social media events on an interaction, numbered consecutively from 6300 to 6313, from receive
 * through reply, retweet, like, forward and transfer.
 */
namespace Dortarix.QuareVex.General
{
    public enum SocialEvent
    {
        Receive = 6300,
        Reply = 6301,
        DirectMessage = 6302,
        Retweet = 6303,
        Done = 6304,
        Cancel = 6305,
        Reject = 6306,
        Share = 6307,
        Comment = 6308,
        CommentReply = 6309,
        Like = 6310,
        ReplyAll = 6311,
        Forward = 6312,
        Transfer = 6313
    }
}
