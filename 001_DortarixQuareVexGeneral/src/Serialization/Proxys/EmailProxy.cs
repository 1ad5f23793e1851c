/*
 * Forwards each IEmail member to the server as a named operation with the interaction ID, leg ID
 * and proxy field. From, To and their Address and DisplayName parts are also held locally: getters
 * read the base class, and setters update it and then queue a server write. Every other property
 * asks the server again on each access. Single writes go out through Set without waiting, while
 * the nested ServerPropertySet caches reads and sends its buffered writes in one synchronous
 * request.
 */
using System;
using System.Collections;
using System.Linq;
using System.Reflection;
using System.Runtime.Serialization;
using Dortarix.QuareVex.General.Remoting;
using Dortarix.QuareVex.General.Stateless;
using Dortarix.Tools;

namespace Dortarix.QuareVex.General.Serialization.Proxys
{
    /// <summary>
    /// Serializable proxy for an e-mail interaction leg, as the other MessageProxy classes are:
    /// calls go to the remote IEmailStateless with the interaction and leg IDs. The e-mail's
    /// fields are read and written as properties of that name on the server.
    /// </summary>
    [Serializable]
    public class EmailProxy : MessageProxy<IEmailStateless>, IEmail
    {
        /// <summary>
        /// Fixes the media type to e-mail and the timestamp argument to DateTime.MinValue, and
        /// passes null for the remaining base arguments.
        /// </summary>
        public EmailProxy(int interactionID, int interactionLegID, int componentID, string from, string to,
            IComponent emailComponent, IPVersion ipVersion, int transferredFrom)
            : base(interactionID, interactionLegID, InteractionMediaType.EMail, componentID, DateTime.MinValue,
                   from, null, null, to, null, null, null, null, ipVersion, emailComponent, transferredFrom)
        {
        }

        /// <summary>
        /// Deserialization constructor that hands the stored state to the base class and adds none
        /// of its own.
        /// </summary>
        protected EmailProxy(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }

        /// <summary>
        /// One GetProperties round trip per call: the name travels in a one-element array, false
        /// goes in the slot ServerPropertySet uses for ignoreCache, and element 0 of the reply is
        /// the value; nothing is cached.
        /// </summary>
        private object Get(string property)
        {
            return ((object[])SyncRequest("GetProperties", InteractionID, InteractionLegID, (IEmail)proxy, false, new[] { property }))[0];
        }

        /// <summary>
        /// Sends a one-entry Hashtable through AsyncRequest with no callback, so the setter does
        /// not wait for the server to apply the value.
        /// </summary>
        private void Set(string property, object value)
        {
            AsyncRequest("SetProperties", InteractionID, InteractionLegID, (IEmail)proxy, new Hashtable { { property, value } });
        }

        /// <summary>
        /// A null value stays null, and a value of another type throws InvalidCastException.
        /// </summary>
        private string GetString(string property)
        {
            return (string)Get(property);
        }

        #region Mail properties

        /// <summary>
        /// The e-mail's properties: read from the server when not cached, written back on Flush.
        /// </summary>
        public IPropertySet PropertySet
        {
            // Each read of this property builds a new ServerPropertySet rather than keeping one in
            // a field.
            get { return new ServerPropertySet(this); }
        }

        /// <summary>
        /// These setters change the local copy before queuing the server write, so the getters
        /// return the new value at once without a request.
        /// </summary>
        public new string From { get { return base.From; } set { base.From = value; Set("From", value); } }
        public new string FromAddress { get { return base.FromAddress; } set { base.FromAddress = value; Set("FromAddress", value); } }
        public new string FromDisplayName { get { return base.FromDisplayName; } set { base.FromDisplayName = value; Set("FromDisplayName", value); } }
        public new string To { get { return base.To; } set { base.To = value; Set("To", value); } }
        public new string ToAddress { get { return base.ToAddress; } set { base.ToAddress = value; Set("ToAddress", value); } }
        public new string ToDisplayName { get { return base.ToDisplayName; } set { base.ToDisplayName = value; Set("ToDisplayName", value); } }
        /// <summary>
        /// ReplyTo and every property below it ask the server on each read, and ReplyTo can only be
        /// read.
        /// </summary>
        public string ReplyTo { get { return GetString("ReplyTo"); } }
        public string Subject { get { return GetString("Subject"); } set { Set("Subject", value); } }
        public string SubjectClean { get { return GetString("SubjectClean"); } set { Set("SubjectClean", value); } }
        public string Cc { get { return GetString("Cc"); } set { Set("Cc", value); } }
        public string Bcc { get { return GetString("Bcc"); } set { Set("Bcc", value); } }

        public string TextBody
        {
            // Reads go through the GetEmailTextBody operation, but writes go through SetProperties
            // under the name TextBody.
            get { return (string)SyncRequest("GetEmailTextBody", InteractionID, InteractionLegID, (IEmail)proxy); }
            set { Set("TextBody", value); }
        }

        public string HTMLBody { get { return GetString("HTMLBody"); } set { Set("HTMLBody", value); } }

        /// <summary>
        /// The HTML body, or the text body when there is none.
        /// </summary>
        public string Body
        {
            get
            {
                // Costs one request for the HTML body, plus a second for the text body only when
                // the HTML body is null or empty.
                string html = HTMLBody;
                return string.IsNullOrEmpty(html) ? TextBody : html;
            }
        }

        public string Sender { get { return GetString("Sender"); } set { Set("Sender", value); } }
        public string Receiver { get { return GetString("Receiver"); } set { Set("Receiver", value); } }
        /// <summary>
        /// Fetches the whole attachment array only to test its length, and a null array would throw
        /// NullReferenceException.
        /// </summary>
        public bool HasAttachments { get { return AttachmentsList.Length > 0; } }
        /// <summary>
        /// Unboxing throws NullReferenceException if the server returns null for this property.
        /// </summary>
        public DateTime DateReceived { get { return (DateTime)Get("DateReceived"); } }
        public DateTime DateSent { get { return (DateTime)Get("DateSent"); } }
        public EmailDisplayMode DisplayMode { get { return (EmailDisplayMode)Get("DisplayMode"); } set { Set("DisplayMode", value); } }
        public string URL { get { return GetString("URL"); } }
        public string ReplyDisplayURL { get { return GetString("ReplyDisplayURL"); } }
        public string ReplyAllDisplayURL { get { return GetString("ReplyAllDisplayURL"); } }
        public string ForwardDisplayURL { get { return GetString("ForwardDisplayURL"); } }
        public string Username { get { return GetString("Username"); } }
        public string Password { get { return GetString("Password"); } }
        public string Server { get { return GetString("Server"); } }
        public string Domain { get { return GetString("Domain"); } }

        public EmailType Type
        {
            // Like TextBody, it is read through its own operation, GetMailType, and written as the
            // property Type.
            get { return (EmailType)SyncRequest("GetMailType", InteractionID, InteractionLegID, (IEmail)proxy); }
            set { Set("Type", value); }
        }

        public string InternalID { get { return GetString("InternalID"); } set { Set("InternalID", value); } }
        public string InternalSender { get { return GetString("InternalSender"); } set { Set("InternalSender", value); } }
        public int ServiceID { get { return GetServiceID(); } }
        public int MailboxID { get { return GetMailboxID(); } }
        public string CustomData { get { return GetString("CustomData"); } set { Set("CustomData", value); } }

        public IAttachment[] AttachmentsList
        {
            get { return (IAttachment[])SyncRequest("AttachmentsList", InteractionID, InteractionLegID, (IEmail)proxy); }
        }

        public bool IsRedirected { get { return (bool)Get("IsRedirected"); } }
        public bool IsTransferred { get { return (bool)Get("IsTransferred"); } }
        public int ThreadID { get { return (int)Get("ThreadID"); } }

        #endregion

        #region Methods

        public int GetServiceID()
        {
            // The request name is this method's own name, taken at run time, so renaming any
            // method that uses GetCurrentMethod changes which server operation it calls.
            return (int)SyncRequest(MethodBase.GetCurrentMethod().Name, InteractionID, InteractionLegID, (IEmail)proxy);
        }

        public int GetMailboxID()
        {
            return (int)SyncRequest(MethodBase.GetCurrentMethod().Name, InteractionID, InteractionLegID, (IEmail)proxy);
        }

        public void Send(RemoteCallBackHandler cb, object state)
        {
            AsyncRequest(MethodBase.GetCurrentMethod().Name, InteractionID, InteractionLegID, (IEmail)proxy, cb, state);
        }

        /// <summary>
        /// Sends the same name, Send, as the overload above, and only the extra fromMailboxID
        /// argument tells the two apart.
        /// </summary>
        public void Send(RemoteCallBackHandler cb, object state, int fromMailboxID)
        {
            AsyncRequest(MethodBase.GetCurrentMethod().Name, InteractionID, InteractionLegID, (IEmail)proxy, cb, state, fromMailboxID);
        }

        public void Reply(RemoteCallBackHandler cb, object state)
        {
            AsyncRequest(MethodBase.GetCurrentMethod().Name, InteractionID, InteractionLegID, (IEmail)proxy, cb, state);
        }

        public void ReplyAll(RemoteCallBackHandler cb, object state)
        {
            AsyncRequest(MethodBase.GetCurrentMethod().Name, InteractionID, InteractionLegID, (IEmail)proxy, cb, state);
        }

        public void Forward(RemoteCallBackHandler cb, object state)
        {
            AsyncRequest(MethodBase.GetCurrentMethod().Name, InteractionID, InteractionLegID, (IEmail)proxy, cb, state);
        }

        public void CustomReply(RemoteCallBackHandler cb, object state, string bodyHeader, string bodyFooter)
        {
            AsyncRequest(MethodBase.GetCurrentMethod().Name, InteractionID, InteractionLegID, (IEmail)proxy, cb, state, bodyHeader, bodyFooter);
        }

        /// <summary>
        /// The attachment with that content id, or null.
        /// </summary>
        public IAttachment GetAttachment(string cid)
        {
            // Downloads the full list on each call and compares content IDs ordinally and
            // case-sensitively. The first match in the server's order wins.
            return AttachmentsList.FirstOrDefault(a => a.ContentId == cid);
        }

        public string AttachFile(byte[] buffer, string fileName, string contentType)
        {
            // Same as the inline overload with inline set to false.
            return AttachFile(buffer, fileName, contentType, false);
        }

        public string AttachFile(byte[] buffer, string fileName, string contentType, int timeout)
        {
            // Uses the generic request with the caller's timeout and never attaches inline. The
            // file data comes before the IDs here, as in the other AttachFile request.
            return (string)SyncRequest<IEmailStateless>(timeout, "AttachFile", buffer, fileName, contentType, false, InteractionID, InteractionLegID, (IEmail)proxy);
        }

        public string AttachFile(byte[] buffer, string fileName, string contentType, bool inline)
        {
            return (string)SyncRequest("AttachFile", buffer, fileName, contentType, inline, InteractionID, InteractionLegID, (IEmail)proxy);
        }

        public void RemoveAttachment(string id)
        {
            // Waits for the server and throws away any result.
            SyncRequest(MethodBase.GetCurrentMethod().Name, InteractionID, InteractionLegID, (IEmail)proxy, id);
        }

        public IContact[] GetAllContacts(int location)
        {
            return (IContact[])SyncRequest(MethodBase.GetCurrentMethod().Name, InteractionID, InteractionLegID, (IEmail)proxy, location);
        }

        public IContact[] GetContactsByProperty(int location, string value, string property)
        {
            return (IContact[])SyncRequest(MethodBase.GetCurrentMethod().Name, InteractionID, InteractionLegID, (IEmail)proxy, location, value, property);
        }

        public string[] CheckContacts(string[] emails)
        {
            return (string[])SyncRequest(MethodBase.GetCurrentMethod().Name, InteractionID, InteractionLegID, (IEmail)proxy, emails);
        }

        public IEmailThreadPreview GetEmailThreadPreview()
        {
            return (IEmailThreadPreview)SyncRequest(MethodBase.GetCurrentMethod().Name, InteractionID, InteractionLegID, (IEmail)proxy);
        }

        public IEmailThreadList GetEmailThread(EmailThreadType emailThreadType, int pageNumber, int pageSize)
        {
            return (IEmailThreadList)SyncRequest(MethodBase.GetCurrentMethod().Name, InteractionID, InteractionLegID, (IEmail)proxy, emailThreadType, pageNumber, pageSize);
        }

        /// <summary>
        /// Saves this e-mail, as it stands, on the server.
        /// </summary>
        public void Save(RemoteCallBackHandler cb, object state)
        {
            // This proxy itself is passed as the e-mail to save, after the callback and state.
            AsyncRequest(MethodBase.GetCurrentMethod().Name, InteractionID, InteractionLegID, (IEmail)proxy, cb, state, (IEmail)this);
        }

        public byte[] DownloadEmail()
        {
            return (byte[])SyncRequest(MethodBase.GetCurrentMethod().Name, InteractionID, InteractionLegID, (IEmail)proxy);
        }

        #endregion

        /// <summary>
        /// A property set backed by the server's properties of this e-mail.
        /// </summary>
        private class ServerPropertySet : PropertySet
        {
            /// <summary>
            /// The owning proxy, whose IDs and proxy field are used by every request from this set.
            /// </summary>
            private readonly EmailProxy email;

            public ServerPropertySet(EmailProxy email)
            {
                this.email = email;
            }

            public override object GetProperty(string property, bool ignoreCache = false)
            {
                // A name that is already in Dirty or Cache is answered by the base class without a
                // request, unless ignoreCache is set.
                if (!ignoreCache && (Dirty.ContainsKey(property) || Cache.ContainsKey(property)))
                {
                    return base.GetProperty(property);
                }
                // ignoreCache is also sent to the server. The reply replaces any cached value, but
                // a pending Dirty entry for the name stays and is still written on flush.
                object value = ((object[])email.SyncRequest("GetProperties", email.InteractionID, email.InteractionLegID, (IEmail)email.proxy, ignoreCache, new[] { property }))[0];
                Cache[property] = value;
                return value;
            }

            public override void FlushProperties()
            {
                // With nothing buffered, no request is sent.
                if (Dirty.Count == 0)
                {
                    return;
                }
                // Sends a copy of Dirty and waits. If this throws, the steps below are skipped and
                // the changes stay buffered for a later flush.
                email.SyncRequest("SetProperties", email.InteractionID, email.InteractionLegID, (IEmail)email.proxy, new Hashtable(Dirty));
                // Once the write succeeds, the written values become the cached ones.
                foreach (var pair in Dirty)
                {
                    Cache[pair.Key] = pair.Value;
                }
                Dirty.Clear();
            }
        }
    }
}
