/*
 * An email handled as a message interaction leg. Addressing, subject and body text, dates, display
 * URLs, account credentials, service and mailbox IDs and attachments are exposed as properties.
 * Sending, replying, forwarding and saving run through methods that take a RemoteCallBackHandler
 * and a state object and return nothing. Attachment, contact and thread lookups are direct calls
 * that return their values.
 */
using System;
using Dortarix.QuareVex.General.Remoting;

namespace Dortarix.QuareVex.General
{
    public interface IEmail : IMessage, IInteractionLeg
    {
        #region Mail properties
        IPropertySet PropertySet { get; }
        string From { get; set; }
        string FromAddress { get; set; }
        string FromDisplayName { get; set; }
        string To { get; set; }
        string ToAddress { get; set; }
        string ToDisplayName { get; set; }
        string ReplyTo { get; }
        string Subject { get; set; }
        string SubjectClean { get; set; }
        string Cc { get; set; }
        string Bcc { get; set; }
        string TextBody { get; set; }
        string HTMLBody { get; set; }
        /// <summary>
        /// Read-only, unlike TextBody and HTMLBody, which can both be set.
        /// </summary>
        string Body { get; } 
        string Sender { get; set; } // ie ToDortarix email address
        string Receiver { get; set; } // ie From email address
        bool HasAttachments { get; }
        DateTime DateReceived { get; }
        DateTime DateSent { get; }
        EmailDisplayMode DisplayMode { get; set; }
        string URL { get; }
        string ReplyDisplayURL { get; }
        string ReplyAllDisplayURL { get; }
        string ForwardDisplayURL { get; }

        /// <summary>
        /// Account credentials and server details are get-only, so they cannot be changed through
        /// this interface.
        /// </summary>
        string Username { get; }
        string Password { get; }
        string Server { get; }
        string Domain { get; }

        EmailType Type { get; set; }
        string InternalID { get; set; }
        string InternalSender { get; set; }


        /// <summary>
        /// These hold the same values that GetServiceID and GetMailboxID below return.
        /// </summary>
        int ServiceID { get; }
        int MailboxID { get; }

        string CustomData { get; set; }
        IAttachment[] AttachmentsList { get; }
        #endregion

        #region Methods
        /// <summary>
        /// Used to get the Service ID from a IEmail interface instance from another AppDomain
        /// </summary>
        /// <exception cref="InternalFaultException{Domain.RemoteException.RemoteException}"/>
        int GetServiceID();
        /// <summary>
        /// Used to get the Mailbox ID from a IEmail interface instance from another AppDomain
        /// </summary>
        /// <exception cref="InternalFaultException{Domain.RemoteException.RemoteException}"/>
        int GetMailboxID();

        void Send(RemoteCallBackHandler cb, object state);
        /// <summary>
        /// Overload that names the mailbox to send from by its integer ID.
        /// </summary>
        void Send(RemoteCallBackHandler cb, object state, int fromMailboxID);
        void Reply(RemoteCallBackHandler cb, object state);
        void ReplyAll(RemoteCallBackHandler cb, object state);
        void Forward(RemoteCallBackHandler cb, object state);
        /// <summary>
        /// Reply variant that also takes bodyHeader and bodyFooter strings.
        /// </summary>
        void CustomReply(RemoteCallBackHandler cb, object state, string bodyHeader, string bodyFooter);
        #region Attachment methods
        IAttachment GetAttachment(string cid);
        /// <summary>
        /// The three AttachFile forms share buffer, file name and content type. They differ only in
        /// the last argument: none, an int timeout, or a bool inline. Each returns a string.
        /// </summary>
        string AttachFile(byte[] buffer, string fileName, string contentType);
        string AttachFile(byte[] buffer, string fileName, string contentType, int timeout);
        string AttachFile(byte[] buffer, string fileName, string contentType, bool inline);
        void RemoveAttachment(string id);
        #endregion

        #region Contacts methods
        IContact[] GetAllContacts(int location);
        /// <summary>
        /// Takes value before property, and both are strings, so swapping them compiles unnoticed.
        /// </summary>
        IContact[] GetContactsByProperty(int location, string value, string property);
        string[] CheckContacts(string[] emails);
        #endregion

        bool IsRedirected { get; }
        bool IsTransferred { get; }

        int ThreadID { get; }

        IEmailThreadPreview GetEmailThreadPreview();
        /// <summary>
        /// Paged read of the thread: pageNumber and pageSize pick the page, and the returned
        /// IEmailThreadList carries a List together with PageNumber and TotalCount.
        /// </summary>
        IEmailThreadList GetEmailThread(EmailThreadType emailThreadType, int pageNumber, int pageSize);

        void Save(RemoteCallBackHandler cb, object state);
        /// <summary>
        /// Returns the message as a byte array, while Save reports only through its callback.
        /// </summary>
        byte[] DownloadEmail();
        #endregion
    }
}
