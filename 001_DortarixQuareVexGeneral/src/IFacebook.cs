/*
 * A Facebook interaction leg whose post, comment and reply IDs can be set. It reads the page, post
 * and comments, and it comments, replies, likes, shares, deletes and lists operations. Each of
 * these methods takes a RemoteCallBackHandler and a state object and returns nothing.
 */
using Dortarix.QuareVex.General.Remoting;
using Dortarix.QuareVex.General.Serialization;

namespace Dortarix.QuareVex.General
{
    public interface IFacebook : IMessage, IInteractionLeg
    {
        FacebookType Type { get; }
        void GetActivePage(RemoteCallBackHandler cb, object state);
        void GetPost(RemoteCallBackHandler cb, object state);
        void GetPostComments(RemoteCallBackHandler cb, object state);
        void Comment(RemoteCallBackHandler cb, object state, string message);
        void ReplyComment(RemoteCallBackHandler cb, object state, string message);
        void TriggerLike(RemoteCallBackHandler cb, object state);
        void Share(RemoteCallBackHandler cb, object state, string message);
        void SharedLink(RemoteCallBackHandler cb, object state, string link);

        void DeleteComment(RemoteCallBackHandler cb, object state, string id);
        string PostID { get; set; }
        string CommentID { get; set; }
        string CommentReplyID { get; set; }

        void GetOperations(RemoteCallBackHandler cb, object state);
    }

}
