/*
 * Twitter interaction that is both a message and an interaction leg. Its operations take a
 * callback and a state object, so their results come back through the callback rather than as
 * return values.
 */
using System;

using Dortarix.QuareVex.General;

namespace Dortarix.QuareVex.General
{
    public interface ITwitter : IMessage, IInteractionLeg
    {
        TwitterType Type { get;}

        void GetActiveUser(Remoting.RemoteCallBackHandler cb, object state);
        void GetFriendship(Remoting.RemoteCallBackHandler cb, object state);
        void GetTweet(Remoting.RemoteCallBackHandler cb, object state);
        void GetDirectMessage(Remoting.RemoteCallBackHandler cb, object state);
        void GetConversation(Remoting.RemoteCallBackHandler cb, object state);
        void Reply(Remoting.RemoteCallBackHandler cb, object state, string reply);
        void SendDirectMessage(Remoting.RemoteCallBackHandler cb, object state, string reply);
        void Retweet(Remoting.RemoteCallBackHandler cb, object state);
        /// <summary>
        /// Decimal holds any 64-bit integer ID exactly, which double cannot.
        /// </summary>
        decimal UserID { get; }
        decimal TweetID { get;}
        void GetOperations(Remoting.RemoteCallBackHandler cb, object state);
    }
}
