/*
 * Holds plain serializable settings records for three kinds of messaging account, each with an
 * account ID, a threshold and the credentials and endpoints its channel needs; they carry no logic
 * and every property can be set freely.
 */
using System;

namespace Dortarix.QuareVex.General.Serialization
{
    [Serializable]
    public class FacebookData : IFacebookData
    {
        public int AccountID { get; set; }

        public int Threshold { get; set; }

        public string PageName { get; set; }

        public string AppID { get; set; }

        public string AppSecret { get; set; }

        public string Token { get; set; }

        public bool ReceiveIM { get; set; }
    }

    [Serializable]
    public class TwitterData : ITwitterData
    {
        public int AccountID { get; set; }

        public int Threshold { get; set; }

        public string AccessToken { get; set; }

        public string AccessTokenSecret { get; set; }

        public string ConsumerKey { get; set; }

        public string ConsumerSecret { get; set; }

        public string AccountName { get; set; }

        public bool ShowFollowersMessage { get; set; }
    }

    [Serializable]
    public class EmailData : IEmailData
    {
        public int AccountID { get; set; }

        public int Threshold { get; set; }

        public short Type { get; set; }

        public string DisplayName { get; set; }

        public string Email { get; set; }

        public string Password { get; set; }

        /// <summary>
        /// Token and RefreshToken allow token-based sign-in alongside Password; nothing here
        /// chooses between them.
        /// </summary>
        public string Token { get; set; }

        public string RefreshToken { get; set; }

        /// <summary>
        /// The SMTP settings serve outgoing mail and the IMAP settings incoming mail, each with its
        /// own host, port and SSL flag.
        /// </summary>
        public string SMTPURL { get; set; }

        public int SMTPPort { get; set; }

        public bool SMTPRequireSSL { get; set; }

        public string IMAPURL { get; set; }

        public int IMAPPort { get; set; }

        public bool IMAPRequireSSL { get; set; }

        public int PollingInterval { get; set; }

        public bool DefaultAccount { get; set; }

        public bool AccountProcessing { get; set; }

        /// <summary>
        /// The Contacts properties form a second, separate set of location and credentials, with
        /// their own token pair, next to the mail account's own.
        /// </summary>
        public short ContactsType { get; set; }
        
        public string ContactsPath { get; set; }
        
        public string ContactsUserName { get; set; }
        
        public string ContactsDomain { get; set; }
       
        public string ContactsPassword { get; set; }

        public string ContactsToken { get; set; }

        public string ContactsRefreshToken { get; set; }
    }

}
