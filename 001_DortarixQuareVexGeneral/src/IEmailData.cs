/*
 * Settable email account settings: display name, address, password and a token pair; URL, port and
 * SSL flag for both SMTP and IMAP; polling interval; default and processing flags; and a parallel
 * set of type, path, user, domain, password and tokens for the contacts source.
 */
using System;

namespace Dortarix.QuareVex.General
{
    public interface IEmailData : IMessageData, IData
    {
        /// <summary>
        /// Type and ContactsType are short codes rather than enums, so any short value is accepted.
        /// </summary>
        short Type { get; set; }
        string DisplayName { get; set; }
        string Email { get; set; }
        string Password { get; set; }
        string Token { get; set; }
        string RefreshToken { get; set; }
        string SMTPURL { get; set; }
        int SMTPPort { get; set; }
        bool SMTPRequireSSL { get; set; }
        string IMAPURL { get; set; }
        int IMAPPort { get; set; }
        bool IMAPRequireSSL { get; set; }
        int PollingInterval { get; set; } // 30=30 secsonds, 1=1 minute, 60=1 hour
        bool DefaultAccount { get; set; }
        bool AccountProcessing { get; set; }
        short ContactsType { get; set; }
        string ContactsPath { get; set; }
        string ContactsUserName { get; set; }
        string ContactsDomain { get; set; }
        string ContactsPassword { get; set; }
        string ContactsToken { get; set; }
        string ContactsRefreshToken { get; set; }
    }

}
