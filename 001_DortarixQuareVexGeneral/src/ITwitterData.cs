/*
 * Message data with settable Twitter credentials (consumer key and secret, access token and
 * secret), an account name and a followers-message flag.
 */
using System;

using Dortarix.QuareVex.General;

namespace Dortarix.QuareVex.General
{
    public interface ITwitterData : IMessageData
    {
        string AccessToken { get; set; }
        string AccessTokenSecret { get; set; }
        string ConsumerKey { get; set; }
        string ConsumerSecret { get; set; }
        string AccountName { get; set; }
        Boolean ShowFollowersMessage { get; set; }
    }
}
